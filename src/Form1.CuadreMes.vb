Imports Cierre_Diario_Caja.Module1
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the month reconciliation grid. Each branch listed in My.Settings.Sucursales gets rows
    ''' CHV, EFV, TJV, ncv, EFC, ATB, DEP and TOTALES covering the first of the month up to the
    ''' picker date. A TOTAL GENERAL block in the same order follows.
    ''' </summary>
    Private Sub CuadreMes()
        '-----------------------------------------------------------------------------------------
        '-----------------------------------------------------------------------------------------
        'CUADRE DEL MES
        '------------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------------
        Dim FilaDV1 As _Totales
        ' Grand total accumulators, kept across branches: FilaDV1 holds ATB, FilaDV2 CHV, FilaDV3
        ' EFV, FilaDV4 TJV, FilaDV5 ncv and FilaDV6 EFC.
        Dim FilaDV2 As _Totales
        Dim FilaDV3 As _Totales
        Dim FilaDV4 As _Totales
        Dim FilaDV5 As _Totales
        Dim FilaDV6 As _Totales
        ' Grand total accumulator for DEP.
        Dim totalesMes3 As _Totales

        '--------------------------------------
        Dim clsCuadreCaja As New clsTablaQUERYCUADRECAJA
        Dim clsCaja As New clsTablaQUERYCAJADIA
        Dim Sucursales As String = My.Settings.Sucursales
        Dim varSucu() As String
        Dim FilasDatos() As DataRow
        Dim Sucursal As String
        Dim clsTablaSucu As clsTablaTABSU
        Dim FilaTotalD As _Totales
        Dim FilaTotalC As _Totales
        Dim FilaTotalCupon As _Totales
        Dim FilaTotalNCV As _Totales
        Dim FilaTotalEFC As _Totales
        Dim FilaTotalATB As _Totales
        Dim FilaTotalDEP As _Totales
        Dim CtaCte As Double
        Dim Abonado As Double
        Dim AFecha As Double
        Dim NroDocto As String
        Dim NroFila As Integer
        ' Entries are not trimmed, so spaces around commas stay part of the name passed to the
        ' NOKOSU lookup.
        varSucu = Sucursales.Split(",")
        clsTablaSucu = New clsTablaTABSU
        clsTablaSucu.ConnectionString = Module1.sConexion
        ' Despite its name, this is the first day of the picker's month and serves as the start
        ' date. A picker on the 15th gives the 1st of that month.
        Dim FechaFinMes As Date = CDate(DateTimePicker1.Value.Year.ToString & "-" & DateTimePicker1.Value.Month.ToString & "-01")
        ConsultaMes = True

        FilaTotalC = New _Totales
        FilaTotalD = New _Totales
        FilaTotalCupon = New _Totales
        FilaTotalNCV = New _Totales
        FilaTotalEFC = New _Totales
        FilaTotalATB = New _Totales
        FilaTotalDEP = New _Totales
        FilaDV2 = New _Totales
        FilaDV3 = New _Totales
        FilaDV4 = New _Totales
        FilaDV5 = New _Totales
        FilaDV6 = New _Totales
        FilaDV1 = New _Totales
        totalesMes3 = New _Totales

        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Cuadre del Mes:"
        DataGridView2.Visible = True
        DataGridView3.Visible = False
        ' The branch table is loaded once. Each list entry is then looked up by name, and its KOSU
        ' code filters the cash query.
        clsTablaSucu.RecargaDatosTabla()

        DataGridView2.Rows.Clear()

        ' Lets the cleared grid and wait cursor repaint before the branch loop starts.
        Application.DoEvents()
        NroDocto = ""
        CtaCte = 0
        For Each Sucursal In varSucu
            clsTablaSucu.Buscar(Sucursal, "NOKOSU")
            clsCaja.Sucursal = clsTablaSucu.KOSU.Trim
            clsCaja.FechaInicial = FechaFinMes
            ' Each reload replaces clsCaja.Datos, so every type below filters the current branch's
            ' rows only.
            clsCaja.FechaFinal = DateTimePicker1.Value
            clsCaja.RecargaDatosTabla()
            ' A first load that failed leaves no columns to select from.
            If clsCaja.Datos.Columns.Count = 0 Then Exit For
            FilasDatos = clsCaja.Datos.Select("TIDP='CHV'")
            NroDocto = ""
            ' Per-type totals are recreated for each branch, while the FilaDV and totalesMes3 sums
            ' carry over.
            FilaTotalC = New _Totales
            CtaCte = 0
            For Each fila In FilasDatos
                ' Consecutive rows with the same NUDP count as one payment, so VADP is added to
                ' Recibido only on the first of them, while VAASDP2 is added for every row. For
                ' example, one 1000 payment spread over two documents of 600 and 400 adds 1000
                ' once, plus 600 and 400. This relies on rows of one NUDP being adjacent in Select
                ' order.
                If fila.Item("NUDP") <> NroDocto Then
                    NroDocto = fila.Item("NUDP")
                    FilaTotalC.Recibido += fila.Item("VADP")
                End If
                ' ANTICIPO rows add their whole VADP to Anticipo instead of being split by date.
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    ' Without a document date, the applied amount counts as PagosDP.
                    If IsDBNull(fila.Item("FEEMDO")) = True Then
                        FilaTotalC.PagosDP += fila.Item("VAASDP2")
                    Else
                        ' CHV, TJV, ATB and DEP treat any date difference as account payment. EFV,
                        ' ncv and EFC only count a payment dated after the document.
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalC.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalC.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalC.Anticipo += fila.Item("VADP")
                End If
                FilaTotalC.Vuelto += fila.Item("VAVUDP")
            Next
            ' Anticipo becomes the remainder of the amount received after same-day, account,
            ' change and no-document amounts. It replaces the ANTICIPO sum whenever the two
            ' differ. For example, 1000 received with 600 same-day and 300 account gives 100.
            If FilaTotalC.Anticipo <> FilaTotalC.Recibido - (FilaTotalC.AbonadoCtaCte + FilaTotalC.AbonadoDia + FilaTotalC.Vuelto + FilaTotalC.PagosDP) Then
                FilaTotalC.Anticipo = FilaTotalC.Recibido - (FilaTotalC.AbonadoCtaCte + FilaTotalC.AbonadoDia + FilaTotalC.Vuelto + FilaTotalC.PagosDP)
            End If
            ' Future-dated amount: the sum of CHV VAASDP2 with FEVEDP after the chosen date,
            ' written as a #yyyy-MM-dd# DataTable literal. Compute returns DBNull when no row
            ' matches, hence the 0. IIf evaluates both branches, so Compute runs twice.
            AFecha = IIf(IsDBNull(clsCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#")) = True, 0, clsCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#"))
            FilaTotalC.AFecha = AFecha
            FilaDV2.Recibido += FilaTotalC.Recibido
            FilaDV2.AbonadoCtaCte += FilaTotalC.AbonadoCtaCte
            FilaDV2.AbonadoDia += FilaTotalC.AbonadoDia
            FilaDV2.Vuelto += FilaTotalC.Vuelto
            FilaDV2.AFecha += FilaTotalC.AFecha
            FilaDV2.Anticipo += FilaTotalC.Anticipo
            FilaDV2.PagosDP += FilaTotalC.PagosDP


            FilasDatos = clsCaja.Datos.Select("TIDP='EFV'")
            NroDocto = ""
            FilaTotalD = New _Totales
            CtaCte = 0
            Abonado = 0
            For Each fila In FilasDatos
                ' EFV also counts a row as a new payment when VADP differs from the previous row.
                ' Two consecutive payments sharing a NUDP but with different amounts are then both
                ' added.
                If fila.Item("NUDP") <> NroDocto Or Abonado <> fila.Item("VADP") Then
                    NroDocto = fila.Item("NUDP")
                    Abonado = fila.Item("VADP")
                    FilaTotalD.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalD.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") > fila.Item("FEEMDO") Then
                            FilaTotalD.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalD.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalD.Anticipo += fila.Item("VADP")
                End If
                FilaTotalD.Vuelto += fila.Item("VAVUDP")
                ' Only negative LEY20956 values are accumulated. They are added to the EFV
                ' remainder below, and positive values have no effect.
                If fila.Item("LEY20956") < 0 Then
                    CtaCte += fila.Item("LEY20956")
                End If
            Next
            If FilaTotalD.Anticipo <> FilaTotalD.Recibido - (FilaTotalD.AbonadoCtaCte + FilaTotalD.AbonadoDia + FilaTotalD.Vuelto + FilaTotalD.PagosDP) + CtaCte Then
                FilaTotalD.Anticipo = FilaTotalD.Recibido - (FilaTotalD.AbonadoCtaCte + FilaTotalD.AbonadoDia + FilaTotalD.Vuelto + FilaTotalD.PagosDP) + CtaCte
            End If
            ' Any EFV remainder below 100 is shown as 0, including negative ones. A remainder of
            ' 40 or of -250 both give 0.
            If FilaTotalD.Anticipo < 100 Then
                FilaTotalD.Anticipo = 0
            End If
            ' EFV, TJV, ncv, EFC, ATB and DEP always carry AFecha 0.
            FilaTotalD.AFecha = 0
            FilaDV3.Recibido += FilaTotalD.Recibido
            FilaDV3.AbonadoCtaCte += FilaTotalD.AbonadoCtaCte
            FilaDV3.AbonadoDia += FilaTotalD.AbonadoDia
            FilaDV3.Vuelto += FilaTotalD.Vuelto
            FilaDV3.Anticipo += FilaTotalD.Anticipo
            FilaDV3.AFecha += FilaTotalD.AFecha
            FilaDV3.PagosDP += FilaTotalD.PagosDP

            FilasDatos = clsCaja.Datos.Select("TIDP='TJV'")
            NroDocto = ""
            FilaTotalCupon = New _Totales
            CtaCte = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NroDocto Then
                    NroDocto = fila.Item("NUDP")
                    FilaTotalCupon.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalCupon.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalCupon.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalCupon.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalCupon.Anticipo += fila.Item("VADP")
                End If
                FilaTotalCupon.Vuelto += fila.Item("VAVUDP")
            Next
            ' The remainder already holds the ANTICIPO amounts, so it replaces their sum. For
            ' example, 200 from ANTICIPO rows and 50 left of the other payments give 250.
            FilaTotalCupon.Anticipo = FilaTotalCupon.Recibido - (FilaTotalCupon.AbonadoCtaCte + FilaTotalCupon.AbonadoDia + FilaTotalCupon.Vuelto + FilaTotalCupon.PagosDP)
            ' A negative TJV remainder first raises Recibido to at least the applied total, then
            ' is recomputed as a plain remainder. For example, 500 received with 400 same-day and
            ' 300 account sets Recibido to 700.
            If FilaTotalCupon.Anticipo < 0 Then
                If FilaTotalCupon.Recibido < (FilaTotalCupon.AbonadoDia + FilaTotalCupon.AbonadoCtaCte) Then
                    FilaTotalCupon.Recibido = FilaTotalCupon.AbonadoDia + FilaTotalCupon.AbonadoCtaCte
                End If
                FilaTotalCupon.Anticipo = FilaTotalCupon.Recibido - (FilaTotalCupon.AbonadoCtaCte + FilaTotalCupon.AbonadoDia + FilaTotalCupon.Vuelto + FilaTotalCupon.PagosDP)
            End If
            AFecha = 0.0
            FilaTotalCupon.AFecha = AFecha
            FilaDV4.Recibido += FilaTotalCupon.Recibido
            FilaDV4.AbonadoCtaCte += FilaTotalCupon.AbonadoCtaCte
            FilaDV4.AbonadoDia += FilaTotalCupon.AbonadoDia
            FilaDV4.Vuelto += FilaTotalCupon.Vuelto
            FilaDV4.AFecha += FilaTotalCupon.AFecha
            FilaDV4.Anticipo += FilaTotalCupon.Anticipo
            FilaDV4.PagosDP += FilaTotalCupon.PagosDP

            ' The type code is lowercase here. Whether it matches depends on
            ' DataTable.CaseSensitive, which defaults to False.
            FilasDatos = clsCaja.Datos.Select("TIDP='ncv'")
            NroDocto = ""
            Abonado = 0
            FilaTotalNCV = New _Totales
            CtaCte = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NroDocto Or Abonado <> fila.Item("VADP") Then
                    NroDocto = fila.Item("NUDP")
                    Abonado = fila.Item("VADP")
                    FilaTotalNCV.Recibido += fila.Item("VADP")
                End If
                If IsDBNull(fila.Item("FEEMDO")) Then
                    FilaTotalNCV.PagosDP += fila.Item("VAASDP2")
                ElseIf fila.Item("FEEMDP") > fila.Item("FEEMDO") Then
                    FilaTotalNCV.AbonadoCtaCte += fila.Item("VAASDP2")
                Else
                    FilaTotalNCV.AbonadoDia += fila.Item("VAASDP2")
                End If
                FilaTotalNCV.Vuelto += fila.Item("VAVUDP")
            Next
            ' The remainder is taken with change included, and only then is Vuelto cleared. The
            ' ncv row therefore shows no change.
            FilaTotalNCV.Anticipo = FilaTotalNCV.Recibido - (FilaTotalNCV.AbonadoCtaCte + FilaTotalNCV.AbonadoDia + FilaTotalNCV.Vuelto + FilaTotalNCV.PagosDP)
            FilaTotalNCV.Vuelto = 0
            AFecha = 0.0
            FilaTotalNCV.AFecha = AFecha
            FilaDV5.Recibido += FilaTotalNCV.Recibido
            FilaDV5.AbonadoCtaCte += FilaTotalNCV.AbonadoCtaCte
            FilaDV5.AbonadoDia += FilaTotalNCV.AbonadoDia
            FilaDV5.Vuelto += FilaTotalNCV.Vuelto
            FilaDV5.AFecha += FilaTotalNCV.AFecha
            FilaDV5.Anticipo += FilaTotalNCV.Anticipo
            FilaDV5.PagosDP += FilaTotalNCV.PagosDP

            FilasDatos = clsCaja.Datos.Select("TIDP='EFC'")
            NroDocto = ""
            Abonado = 0
            FilaTotalEFC = New _Totales
            CtaCte = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NroDocto Or Abonado <> fila.Item("VADP") Then
                    NroDocto = fila.Item("NUDP")
                    Abonado = fila.Item("VADP")
                    ' EFC amounts are negated, so this type shows as negative in every column.
                    FilaTotalEFC.Recibido += fila.Item("VADP") * (-1)
                End If
                If IsDBNull(fila.Item("FEEMDO")) Then
                    FilaTotalEFC.PagosDP += fila.Item("VAASDP2") * (-1)
                ElseIf fila.Item("FEEMDP") > fila.Item("FEEMDO") Then
                    FilaTotalEFC.AbonadoCtaCte += fila.Item("VAASDP2") * (-1)
                Else
                    FilaTotalEFC.AbonadoDia += fila.Item("VAASDP2") * (-1)
                End If
                FilaTotalEFC.Vuelto += fila.Item("VAVUDP") * (-1)
            Next
            FilaTotalEFC.Anticipo = FilaTotalEFC.Recibido - (FilaTotalEFC.AbonadoCtaCte + FilaTotalEFC.AbonadoDia + FilaTotalEFC.Vuelto + FilaTotalEFC.PagosDP)
            ' For EFC, a nonzero remainder with Recibido below the applied total sets AbonadoDia
            ' to what Recibido leaves after AbonadoCtaCte, then recomputes the remainder.
            If FilaTotalEFC.Anticipo <> 0 Then
                If FilaTotalEFC.Recibido < (FilaTotalEFC.AbonadoDia + FilaTotalEFC.AbonadoCtaCte) Then
                    FilaTotalEFC.AbonadoDia = FilaTotalEFC.Recibido - FilaTotalEFC.AbonadoCtaCte
                End If
                FilaTotalEFC.Anticipo = FilaTotalEFC.Recibido - (FilaTotalEFC.AbonadoCtaCte + FilaTotalEFC.AbonadoDia + FilaTotalEFC.Vuelto + FilaTotalEFC.PagosDP)
            End If
            AFecha = 0.0
            FilaTotalEFC.AFecha = AFecha
            FilaDV6.Recibido += FilaTotalEFC.Recibido
            FilaDV6.AbonadoCtaCte += FilaTotalEFC.AbonadoCtaCte
            FilaDV6.AbonadoDia += FilaTotalEFC.AbonadoDia
            FilaDV6.Vuelto += FilaTotalEFC.Vuelto
            FilaDV6.AFecha += FilaTotalEFC.AFecha
            FilaDV6.Anticipo += FilaTotalEFC.Anticipo
            FilaDV6.PagosDP += FilaTotalEFC.PagosDP

            FilasDatos = clsCaja.Datos.Select("TIDP='ATB'")
            NroDocto = ""
            FilaTotalATB = New _Totales
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NroDocto Then
                    NroDocto = fila.Item("NUDP")
                    FilaTotalATB.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalATB.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalATB.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalATB.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalATB.Anticipo += fila.Item("VADP")
                End If
                FilaTotalATB.Vuelto += fila.Item("VAVUDP")
            Next
            If FilaTotalATB.Anticipo <> FilaTotalATB.Recibido - (FilaTotalATB.AbonadoCtaCte + FilaTotalATB.AbonadoDia + FilaTotalATB.Vuelto + FilaTotalATB.PagosDP) Then
                FilaTotalATB.Anticipo = FilaTotalATB.Recibido - (FilaTotalATB.AbonadoCtaCte + FilaTotalATB.AbonadoDia + FilaTotalATB.Vuelto + FilaTotalATB.PagosDP)
            End If
            AFecha = 0.0
            FilaTotalATB.AFecha = AFecha
            FilaDV1.Recibido += FilaTotalATB.Recibido
            FilaDV1.AbonadoCtaCte += FilaTotalATB.AbonadoCtaCte
            FilaDV1.AbonadoDia += FilaTotalATB.AbonadoDia
            FilaDV1.Vuelto += FilaTotalATB.Vuelto
            FilaDV1.AFecha += FilaTotalATB.AFecha
            FilaDV1.Anticipo += FilaTotalATB.Anticipo
            FilaDV1.PagosDP += FilaTotalATB.PagosDP

            FilasDatos = clsCaja.Datos.Select("TIDP='DEP'")
            NroDocto = ""
            FilaTotalDEP = New _Totales
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NroDocto Then
                    NroDocto = fila.Item("NUDP")
                    FilaTotalDEP.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalDEP.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalDEP.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalDEP.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalDEP.Anticipo += fila.Item("VADP")
                End If
                FilaTotalDEP.Vuelto += fila.Item("VAVUDP")
            Next
            ' DEP computes the remainder only when no ANTICIPO rows were summed. Otherwise it
            ' keeps the ANTICIPO sum as it is.
            If FilaTotalDEP.Anticipo = 0 Then
                FilaTotalDEP.Anticipo = FilaTotalDEP.Recibido - (FilaTotalDEP.AbonadoCtaCte + FilaTotalDEP.AbonadoDia + FilaTotalDEP.Vuelto + FilaTotalDEP.PagosDP)
            End If
            AFecha = 0.0
            FilaTotalDEP.AFecha = AFecha
            totalesMes3.Recibido += FilaTotalDEP.Recibido
            totalesMes3.AbonadoCtaCte += FilaTotalDEP.AbonadoCtaCte
            totalesMes3.AbonadoDia += FilaTotalDEP.AbonadoDia
            totalesMes3.Vuelto += FilaTotalDEP.Vuelto
            totalesMes3.AFecha += FilaTotalDEP.AFecha
            totalesMes3.Anticipo += FilaTotalDEP.Anticipo
            totalesMes3.PagosDP += FilaTotalDEP.PagosDP

            ' The row count before Add is the index of the row being added, used to color its
            ' first cell.
            NroFila = DataGridView2.Rows.Count
            DataGridView2.Rows.Add(clsTablaSucu.NOKOSU, "CHV", FilaTotalC.Recibido, FilaTotalC.AbonadoDia, FilaTotalC.AbonadoCtaCte, FilaTotalC.Anticipo, FilaTotalC.Vuelto, FilaTotalC.AFecha, FilaTotalC.PagosDP)
            DataGridView2.Rows.Item(NroFila).Cells(0).Style.BackColor = Color.LightBlue

            DataGridView2.Rows.Add("", "EFV", FilaTotalD.Recibido, FilaTotalD.AbonadoDia, FilaTotalD.AbonadoCtaCte, FilaTotalD.Anticipo, FilaTotalD.Vuelto, FilaTotalD.AFecha, FilaTotalD.PagosDP)
            DataGridView2.Rows.Add("", "TJV", FilaTotalCupon.Recibido, FilaTotalCupon.AbonadoDia, FilaTotalCupon.AbonadoCtaCte, FilaTotalCupon.Anticipo, FilaTotalCupon.Vuelto, FilaTotalCupon.AFecha, FilaTotalCupon.PagosDP)
            DataGridView2.Rows.Add("", "ncv", FilaTotalNCV.Recibido, FilaTotalNCV.AbonadoDia, FilaTotalNCV.AbonadoCtaCte, FilaTotalNCV.Anticipo, FilaTotalNCV.Vuelto, FilaTotalNCV.AFecha, FilaTotalNCV.PagosDP)
            DataGridView2.Rows.Add("", "EFC", FilaTotalEFC.Recibido, FilaTotalEFC.AbonadoDia, FilaTotalEFC.AbonadoCtaCte, FilaTotalEFC.Anticipo, FilaTotalEFC.Vuelto, FilaTotalEFC.AFecha, FilaTotalEFC.PagosDP)
            DataGridView2.Rows.Add("", "ATB", FilaTotalATB.Recibido, FilaTotalATB.AbonadoDia, FilaTotalATB.AbonadoCtaCte, FilaTotalATB.Anticipo, FilaTotalATB.Vuelto, FilaTotalATB.AFecha, FilaTotalATB.PagosDP)
            DataGridView2.Rows.Add("", "DEP", FilaTotalDEP.Recibido, FilaTotalDEP.AbonadoDia, FilaTotalDEP.AbonadoCtaCte, FilaTotalDEP.Anticipo, FilaTotalDEP.Vuelto, FilaTotalDEP.AFecha, FilaTotalDEP.PagosDP)
            NroFila = DataGridView2.Rows.Count
            ' AFecha takes only CHV, the one type given a nonzero value.
            DataGridView2.Rows.Add("TOTALES", "", FilaTotalC.Recibido + FilaTotalD.Recibido + FilaTotalCupon.Recibido + FilaTotalNCV.Recibido + FilaTotalEFC.Recibido + FilaTotalATB.Recibido + FilaTotalDEP.Recibido, FilaTotalC.AbonadoDia + FilaTotalD.AbonadoDia + FilaTotalCupon.AbonadoDia + FilaTotalNCV.AbonadoDia + FilaTotalEFC.AbonadoDia + FilaTotalATB.AbonadoDia + FilaTotalDEP.AbonadoDia, FilaTotalC.AbonadoCtaCte + FilaTotalD.AbonadoCtaCte + FilaTotalCupon.AbonadoCtaCte + FilaTotalNCV.AbonadoCtaCte + FilaTotalEFC.AbonadoCtaCte + FilaTotalATB.AbonadoCtaCte + FilaTotalDEP.AbonadoCtaCte, FilaTotalC.Anticipo + FilaTotalD.Anticipo + FilaTotalCupon.Anticipo + FilaTotalNCV.Anticipo + FilaTotalEFC.Anticipo + FilaTotalATB.Anticipo + FilaTotalDEP.Anticipo, FilaTotalC.Vuelto + FilaTotalD.Vuelto + FilaTotalCupon.Vuelto + FilaTotalNCV.Vuelto + FilaTotalEFC.Vuelto + FilaTotalATB.Vuelto + FilaTotalDEP.Vuelto, FilaTotalC.AFecha, FilaTotalC.PagosDP + FilaTotalD.PagosDP + FilaTotalCupon.PagosDP + FilaTotalNCV.PagosDP + FilaTotalEFC.PagosDP + FilaTotalATB.PagosDP + FilaTotalDEP.PagosDP)
            DataGridView2.Rows.Item(NroFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Styling covers columns 1 to 8, so the grid needs the nine columns that Add fills.
            ' Column 0 is only right-aligned.
            For l = 1 To 8
                DataGridView2.Rows.Item(NroFila).Cells(l).Style.BackColor = Color.Blue
                DataGridView2.Rows.Item(NroFila).Cells(l).Style.ForeColor = Color.White
            Next


            ' Repaints the grid after each branch and processes pending window messages while the
            ' loop runs.
            Application.DoEvents()
        Next
        NroFila = DataGridView2.Rows.Count
        DataGridView2.Rows.Add("TOTAL GENERAL", "CHV", FilaDV2.Recibido, FilaDV2.AbonadoDia, FilaDV2.AbonadoCtaCte, FilaDV2.Anticipo, FilaDV2.Vuelto, FilaDV2.AFecha, FilaDV2.PagosDP)
        DataGridView2.Rows.Item(NroFila).Cells(0).Style.BackColor = Color.LightGreen
        DataGridView2.Rows.Add("", "EFV", FilaDV3.Recibido, FilaDV3.AbonadoDia, FilaDV3.AbonadoCtaCte, FilaDV3.Anticipo, FilaDV3.Vuelto, FilaDV3.AFecha, FilaDV3.PagosDP)
        DataGridView2.Rows.Add("", "TJV", FilaDV4.Recibido, FilaDV4.AbonadoDia, FilaDV4.AbonadoCtaCte, FilaDV4.Anticipo, FilaDV4.Vuelto, FilaDV4.AFecha, FilaDV4.PagosDP)
        DataGridView2.Rows.Add("", "ncv", FilaDV5.Recibido, FilaDV5.AbonadoDia, FilaDV5.AbonadoCtaCte, FilaDV5.Anticipo, FilaDV5.Vuelto, FilaDV5.AFecha, FilaDV5.PagosDP)
        DataGridView2.Rows.Add("", "EFC", FilaDV6.Recibido, FilaDV6.AbonadoDia, FilaDV6.AbonadoCtaCte, FilaDV6.Anticipo, FilaDV6.Vuelto, FilaDV6.AFecha, FilaDV6.PagosDP)
        DataGridView2.Rows.Add("", "ATB", FilaDV1.Recibido, FilaDV1.AbonadoDia, FilaDV1.AbonadoCtaCte, FilaDV1.Anticipo, FilaDV1.Vuelto, FilaDV1.AFecha, FilaDV1.PagosDP)
        DataGridView2.Rows.Add("", "DEP", totalesMes3.Recibido, totalesMes3.AbonadoDia, totalesMes3.AbonadoCtaCte, totalesMes3.Anticipo, totalesMes3.Vuelto, totalesMes3.AFecha, totalesMes3.PagosDP)
        NroFila = DataGridView2.Rows.Count
        DataGridView2.Rows.Add("TOTALES", "", FilaDV2.Recibido + FilaDV3.Recibido + FilaDV4.Recibido + FilaDV5.Recibido + FilaDV6.Recibido + FilaDV1.Recibido + totalesMes3.Recibido, FilaDV2.AbonadoDia + FilaDV3.AbonadoDia + FilaDV4.AbonadoDia + FilaDV5.AbonadoDia + FilaDV6.AbonadoDia + FilaDV1.AbonadoDia + totalesMes3.AbonadoDia, FilaDV2.AbonadoCtaCte + FilaDV3.AbonadoCtaCte + FilaDV4.AbonadoCtaCte + FilaDV5.AbonadoCtaCte + FilaDV6.AbonadoCtaCte + FilaDV1.AbonadoCtaCte + totalesMes3.AbonadoCtaCte, FilaDV2.Anticipo + FilaDV3.Anticipo + FilaDV4.Anticipo + FilaDV5.Anticipo + FilaDV6.Anticipo + FilaDV1.Anticipo + totalesMes3.Anticipo, FilaDV2.Vuelto + FilaDV3.Vuelto + FilaDV4.Vuelto + FilaDV5.Vuelto + FilaDV6.Vuelto + FilaDV1.Vuelto + totalesMes3.Vuelto, FilaDV2.AFecha, FilaDV2.PagosDP + FilaDV3.PagosDP + FilaDV4.PagosDP + FilaDV5.PagosDP + FilaDV6.PagosDP + FilaDV1.PagosDP + totalesMes3.PagosDP)
        DataGridView2.Rows.Item(NroFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
        For l = 1 To 8
            DataGridView2.Rows.Item(NroFila).Cells(l).Style.BackColor = Color.Green
            DataGridView2.Rows.Item(NroFila).Cells(l).Style.ForeColor = Color.White
        Next
        Me.Cursor = Cursors.Default
    End Sub
End Class
