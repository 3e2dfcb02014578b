' Builds a month-to-date cash reconciliation in DataGridView2. For each branch name in the
' Sucursales setting, it loads cash records from the first of the picker's month up to the
' picker's date. It then folds each payment type (CHV, EFV, TJV, ncv, EFC, ATB, DEP) into a
' _Totales record and writes one grid row per type plus a TOTALES row for the branch. Every
' applied amount is classed as same-day, account, unmatched or advance, and Anticipo is then
' derived as the unapplied remainder under rules that differ per type. Branch figures also feed
' running grand totals, printed after the loop as a TOTAL GENERAL block. The branch table must be
' loaded before each name is looked up, and clsCaja's branch and dates must be set before it
' reloads.
Imports Cierre_Diario_Caja.Module1
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its only inputs are DateTimePicker1 and the Sucursales setting. The grid is cleared first,
    ''' so a second run replaces the previous report instead of appending to it.
    ''' </summary>
    Private Sub CuadreMes()
        '-----------------------------------------------------------------------------------------
        '-----------------------------------------------------------------------------------------
        'CUADRE DEL MES
        '------------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------------
        Dim TotalGeneralATB As _Totales
        ' Grand total accumulators, one per payment type, kept across branches.
        Dim TotalGeneralCHV As _Totales
        Dim TotalGeneralEFV As _Totales
        Dim TotalGeneralTJV As _Totales
        Dim TotalGeneralNCV As _Totales
        Dim TotalGeneralEFC As _Totales
        Dim TotalGeneralDEP As _Totales

        '--------------------------------------
        Dim clsCaja As New clsTablaQUERYCAJADIA
        ' Holds branch names matched against the NOKOSU column, not branch codes.
        Dim Sucursales As String = My.Settings.Sucursales
        Dim varSucu() As String
        Dim FilasDatos() As DataRow
        Dim Sucursal As String
        Dim clsTablaSucu As clsTablaTABSU
        ' Per-branch figures for one payment type. The grid shows them in the order Recibido,
        ' AbonadoDia, AbonadoCtaCte, Anticipo, Vuelto, AFecha, PagosDP.
        Dim FilaTotalEFV As _Totales
        Dim FilaTotalCHV As _Totales
        Dim FilaTotalTJV As _Totales
        Dim FilaTotalNCV As _Totales
        Dim FilaTotalEFC As _Totales
        Dim FilaTotalATB As _Totales
        Dim FilaTotalDEP As _Totales
        ' Sums only the negative LEY20956 values, and is read only in the EFV section.
        Dim Ley20956 As Double
        ' Hold the previous row's payment number and amount, so an amount repeated on consecutive
        ' rows is counted once in Recibido.
        Dim VADPAnterior As Double
        Dim NUDPAnterior As String
        Dim NroFila As Integer
        ' Entries are not trimmed, so a space after a comma stays part of the name that is
        ' searched.
        varSucu = Sucursales.Split(",")
        clsTablaSucu = New clsTablaTABSU
        clsTablaSucu.ConnectionString = Module1.sConexion
        ' The first day of the picker's month, the start date. A picker on the 15th gives the 1st
        ' of that month.
        Dim FechaInicioMes As Date = CDate(DateTimePicker1.Value.Year.ToString & "-" & DateTimePicker1.Value.Month.ToString & "-01")
        ' Sets the form-level flag before the month query runs; this method never resets it.
        ConsultaMes = True

        FilaTotalCHV = New _Totales
        FilaTotalEFV = New _Totales
        FilaTotalTJV = New _Totales
        FilaTotalNCV = New _Totales
        FilaTotalEFC = New _Totales
        FilaTotalATB = New _Totales
        FilaTotalDEP = New _Totales
        TotalGeneralCHV = New _Totales
        TotalGeneralEFV = New _Totales
        TotalGeneralTJV = New _Totales
        TotalGeneralNCV = New _Totales
        TotalGeneralEFC = New _Totales
        TotalGeneralATB = New _Totales
        TotalGeneralDEP = New _Totales

        ' The default cursor is restored only at the very end of the method.
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Cuadre del Mes:"
        DataGridView2.Visible = True
        DataGridView3.Visible = False
        ' Loads the branch table once, before the per-name lookups in the loop.
        clsTablaSucu.RecargaDatosTabla()

        DataGridView2.Rows.Clear()

        ' Lets the cleared grid and the new label repaint before the long loop starts.
        Application.DoEvents()
        NUDPAnterior = ""
        Ley20956 = 0
        For Each Sucursal In varSucu
            ' Looks the configured name up in the NOKOSU column. The trimmed KOSU becomes
            ' clsCaja's branch filter, and NOKOSU labels the branch's first grid row.
            clsTablaSucu.Buscar(Sucursal, "NOKOSU")
            clsCaja.Sucursal = clsTablaSucu.KOSU.Trim
            clsCaja.FechaInicial = FechaInicioMes
            ' The start date is midnight on day 1, while the end date is the picker's full value.
            clsCaja.FechaFinal = DateTimePicker1.Value
            ' The branch and both dates must be assigned before this reload, because they filter
            ' what it loads.
            clsCaja.RecargaDatosTabla()
            ' A first load that failed leaves no columns to select from.
            If clsCaja.Datos.Columns.Count = 0 Then Exit For
            ' Select is given no sort order, so the repeat check below only works on rows in the
            ' order Select returns them.
            FilasDatos = clsCaja.Datos.Select("TIDP='CHV'")
            NUDPAnterior = ""
            ' Per-type totals are recreated for each branch, while the TotalGeneral sums carry over.
            FilaTotalCHV = New _Totales
            Ley20956 = 0
            For Each fila In FilasDatos
                ' Only consecutive repeats collapse: NUDP A/100, A/100, B/50 gives Recibido 150,
                ' but A, B, A would count A twice.
                If fila.Item("NUDP") <> NUDPAnterior Then
                    NUDPAnterior = fila.Item("NUDP")
                    FilaTotalCHV.Recibido += fila.Item("VADP")
                End If
                ' Rows not marked ANTICIPO are classed by their dates. Rows marked ANTICIPO add
                ' their full VADP, not VAASDP2, to Anticipo.
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    ' A missing FEEMDO sends the applied amount to PagosDP.
                    If IsDBNull(fila.Item("FEEMDO")) = True Then
                        FilaTotalCHV.PagosDP += fila.Item("VAASDP2")
                    Else
                        ' For CHV, TJV, ATB and DEP, any difference between the two dates counts
                        ' as account payment. EFV, ncv and EFC test with > instead, so there an
                        ' FEEMDP earlier than FEEMDO falls into AbonadoDia.
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalCHV.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalCHV.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalCHV.Anticipo += fila.Item("VADP")
                End If
                ' Change is summed on every row, including rows whose VADP was skipped as a
                ' repeat.
                FilaTotalCHV.Vuelto += fila.Item("VAVUDP")
            Next
            ' In effect, Anticipo always ends up as the remainder. With Recibido 500, AbonadoDia
            ' 300, AbonadoCtaCte 100 and nothing else, it becomes 100 whatever the ANTICIPO rows
            ' summed.
            If FilaTotalCHV.Anticipo <> FilaTotalCHV.Recibido - (FilaTotalCHV.AbonadoCtaCte + FilaTotalCHV.AbonadoDia + FilaTotalCHV.Vuelto + FilaTotalCHV.PagosDP) Then
                FilaTotalCHV.Anticipo = FilaTotalCHV.Recibido - (FilaTotalCHV.AbonadoCtaCte + FilaTotalCHV.AbonadoDia + FilaTotalCHV.Vuelto + FilaTotalCHV.PagosDP)
            End If
            ' Compute runs the same SUM twice: first to test for DBNull, which it returns when no
            ' CHV row has FEVEDP after the picker's date, then to take the value. Month and day
            ' are zero-padded into a #yyyy-MM-dd# literal, and the sum covers every loaded CHV
            ' row, repeats included.
            FilaTotalCHV.AFecha = IIf(IsDBNull(clsCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#")) = True, 0, clsCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#"))
            ' The branch figures are added to the grand totals only after all adjustments, so the
            ' TOTAL GENERAL block holds the adjusted values.
            TotalGeneralCHV.Recibido += FilaTotalCHV.Recibido
            TotalGeneralCHV.AbonadoCtaCte += FilaTotalCHV.AbonadoCtaCte
            TotalGeneralCHV.AbonadoDia += FilaTotalCHV.AbonadoDia
            TotalGeneralCHV.Vuelto += FilaTotalCHV.Vuelto
            TotalGeneralCHV.AFecha += FilaTotalCHV.AFecha
            TotalGeneralCHV.Anticipo += FilaTotalCHV.Anticipo
            TotalGeneralCHV.PagosDP += FilaTotalCHV.PagosDP


            FilasDatos = clsCaja.Datos.Select("TIDP='EFV'")
            NUDPAnterior = ""
            FilaTotalEFV = New _Totales
            Ley20956 = 0
            VADPAnterior = 0
            For Each fila In FilasDatos
                ' EFV, ncv and EFC also count a row when its amount changes under the same number.
                ' NUDP A/100, A/100, A/80, B/80 gives 100 + 80 + 80 = 260.
                If fila.Item("NUDP") <> NUDPAnterior Or VADPAnterior <> fila.Item("VADP") Then
                    NUDPAnterior = fila.Item("NUDP")
                    VADPAnterior = fila.Item("VADP")
                    FilaTotalEFV.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalEFV.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") > fila.Item("FEEMDO") Then
                            FilaTotalEFV.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalEFV.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalEFV.Anticipo += fila.Item("VADP")
                End If
                FilaTotalEFV.Vuelto += fila.Item("VAVUDP")
                ' Only negative adjustments are collected, and they lower the remainder below.
                If fila.Item("LEY20956") < 0 Then
                    Ley20956 += fila.Item("LEY20956")
                End If
            Next
            ' With Recibido 1000, AbonadoDia 900 and Ley20956 -3, the remainder is 1000 - 900 - 3
            ' = 97.
            If FilaTotalEFV.Anticipo <> FilaTotalEFV.Recibido - (FilaTotalEFV.AbonadoCtaCte + FilaTotalEFV.AbonadoDia + FilaTotalEFV.Vuelto + FilaTotalEFV.PagosDP) + Ley20956 Then
                FilaTotalEFV.Anticipo = FilaTotalEFV.Recibido - (FilaTotalEFV.AbonadoCtaCte + FilaTotalEFV.AbonadoDia + FilaTotalEFV.Vuelto + FilaTotalEFV.PagosDP) + Ley20956
            End If
            ' Any remainder under 100, negatives included, is shown as zero, so the 97 above
            ' becomes 0 while 100 stays.
            If FilaTotalEFV.Anticipo < 100 Then
                FilaTotalEFV.Anticipo = 0
            End If
            ' Only CHV gets a nonzero AFecha; every other type sets it to zero.
            FilaTotalEFV.AFecha = 0
            TotalGeneralEFV.Recibido += FilaTotalEFV.Recibido
            TotalGeneralEFV.AbonadoCtaCte += FilaTotalEFV.AbonadoCtaCte
            TotalGeneralEFV.AbonadoDia += FilaTotalEFV.AbonadoDia
            TotalGeneralEFV.Vuelto += FilaTotalEFV.Vuelto
            TotalGeneralEFV.Anticipo += FilaTotalEFV.Anticipo
            TotalGeneralEFV.AFecha += FilaTotalEFV.AFecha
            TotalGeneralEFV.PagosDP += FilaTotalEFV.PagosDP

            ' TJV follows the CHV classification, with its own handling of a negative remainder.
            FilasDatos = clsCaja.Datos.Select("TIDP='TJV'")
            NUDPAnterior = ""
            FilaTotalTJV = New _Totales
            Ley20956 = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NUDPAnterior Then
                    NUDPAnterior = fila.Item("NUDP")
                    FilaTotalTJV.Recibido += fila.Item("VADP")
                End If
                If Trim(fila.Item("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(fila.Item("FEEMDO")) Then
                        FilaTotalTJV.PagosDP += fila.Item("VAASDP2")
                    Else
                        If fila.Item("FEEMDP") <> fila.Item("FEEMDO") Then
                            FilaTotalTJV.AbonadoCtaCte += fila.Item("VAASDP2")
                        Else
                            FilaTotalTJV.AbonadoDia += fila.Item("VAASDP2")
                        End If
                    End If
                Else
                    FilaTotalTJV.Anticipo += fila.Item("VADP")
                End If
                FilaTotalTJV.Vuelto += fila.Item("VAVUDP")
            Next
            ' The remainder already holds the ANTICIPO amounts, so it replaces their sum. For
            ' example, 200 from ANTICIPO rows and 50 left of the other payments give 250.
            FilaTotalTJV.Anticipo = FilaTotalTJV.Recibido - (FilaTotalTJV.AbonadoCtaCte + FilaTotalTJV.AbonadoDia + FilaTotalTJV.Vuelto + FilaTotalTJV.PagosDP)
            ' With Recibido 100, AbonadoDia 80 and AbonadoCtaCte 40, the remainder is -20, so
            ' Recibido is raised to 120 and the remainder becomes 0. If Vuelto were 10, it would
            ' stay at -10.
            If FilaTotalTJV.Anticipo < 0 Then
                If FilaTotalTJV.Recibido < (FilaTotalTJV.AbonadoDia + FilaTotalTJV.AbonadoCtaCte) Then
                    FilaTotalTJV.Recibido = FilaTotalTJV.AbonadoDia + FilaTotalTJV.AbonadoCtaCte
                End If
                FilaTotalTJV.Anticipo = FilaTotalTJV.Recibido - (FilaTotalTJV.AbonadoCtaCte + FilaTotalTJV.AbonadoDia + FilaTotalTJV.Vuelto + FilaTotalTJV.PagosDP)
            End If
            FilaTotalTJV.AFecha = 0
            TotalGeneralTJV.Recibido += FilaTotalTJV.Recibido
            TotalGeneralTJV.AbonadoCtaCte += FilaTotalTJV.AbonadoCtaCte
            TotalGeneralTJV.AbonadoDia += FilaTotalTJV.AbonadoDia
            TotalGeneralTJV.Vuelto += FilaTotalTJV.Vuelto
            TotalGeneralTJV.AFecha += FilaTotalTJV.AFecha
            TotalGeneralTJV.Anticipo += FilaTotalTJV.Anticipo
            TotalGeneralTJV.PagosDP += FilaTotalTJV.PagosDP

            ' Select compares strings according to the table's CaseSensitive setting, so that
            ' setting decides whether 'ncv' matches upper-case codes.
            FilasDatos = clsCaja.Datos.Select("TIDP='ncv'")
            NUDPAnterior = ""
            VADPAnterior = 0
            FilaTotalNCV = New _Totales
            Ley20956 = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NUDPAnterior Or VADPAnterior <> fila.Item("VADP") Then
                    NUDPAnterior = fila.Item("NUDP")
                    VADPAnterior = fila.Item("VADP")
                    FilaTotalNCV.Recibido += fila.Item("VADP")
                End If
                ' There is no ANTICIPO test here, so every row lands in PagosDP, AbonadoCtaCte or
                ' AbonadoDia.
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
            FilaTotalNCV.AFecha = 0
            TotalGeneralNCV.Recibido += FilaTotalNCV.Recibido
            TotalGeneralNCV.AbonadoCtaCte += FilaTotalNCV.AbonadoCtaCte
            TotalGeneralNCV.AbonadoDia += FilaTotalNCV.AbonadoDia
            TotalGeneralNCV.Vuelto += FilaTotalNCV.Vuelto
            TotalGeneralNCV.AFecha += FilaTotalNCV.AFecha
            TotalGeneralNCV.Anticipo += FilaTotalNCV.Anticipo
            TotalGeneralNCV.PagosDP += FilaTotalNCV.PagosDP

            ' EFC amounts are negated as they are read, so its row shows negative figures; a VADP
            ' of 100 adds -100 to Recibido.
            FilasDatos = clsCaja.Datos.Select("TIDP='EFC'")
            NUDPAnterior = ""
            VADPAnterior = 0
            FilaTotalEFC = New _Totales
            Ley20956 = 0
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NUDPAnterior Or VADPAnterior <> fila.Item("VADP") Then
                    NUDPAnterior = fila.Item("NUDP")
                    VADPAnterior = fila.Item("VADP")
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
                ' Because the amounts are negative, "below" means more negative than the applied
                ' total.
                If FilaTotalEFC.Recibido < (FilaTotalEFC.AbonadoDia + FilaTotalEFC.AbonadoCtaCte) Then
                    FilaTotalEFC.AbonadoDia = FilaTotalEFC.Recibido - FilaTotalEFC.AbonadoCtaCte
                End If
                ' Example: Recibido -100, AbonadoCtaCte -30, AbonadoDia -50 leave a remainder of
                ' -20. Since -100 < -80, AbonadoDia becomes -100 - (-30) = -70 and the remainder
                ' becomes 0.
                FilaTotalEFC.Anticipo = FilaTotalEFC.Recibido - (FilaTotalEFC.AbonadoCtaCte + FilaTotalEFC.AbonadoDia + FilaTotalEFC.Vuelto + FilaTotalEFC.PagosDP)
            End If
            FilaTotalEFC.AFecha = 0
            TotalGeneralEFC.Recibido += FilaTotalEFC.Recibido
            TotalGeneralEFC.AbonadoCtaCte += FilaTotalEFC.AbonadoCtaCte
            TotalGeneralEFC.AbonadoDia += FilaTotalEFC.AbonadoDia
            TotalGeneralEFC.Vuelto += FilaTotalEFC.Vuelto
            TotalGeneralEFC.AFecha += FilaTotalEFC.AFecha
            TotalGeneralEFC.Anticipo += FilaTotalEFC.Anticipo
            TotalGeneralEFC.PagosDP += FilaTotalEFC.PagosDP

            ' ATB uses the same classification as CHV, but its AFecha is zero.
            FilasDatos = clsCaja.Datos.Select("TIDP='ATB'")
            NUDPAnterior = ""
            FilaTotalATB = New _Totales
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NUDPAnterior Then
                    NUDPAnterior = fila.Item("NUDP")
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
            ' As with CHV, this leaves Anticipo equal to the remainder in every case.
            If FilaTotalATB.Anticipo <> FilaTotalATB.Recibido - (FilaTotalATB.AbonadoCtaCte + FilaTotalATB.AbonadoDia + FilaTotalATB.Vuelto + FilaTotalATB.PagosDP) Then
                FilaTotalATB.Anticipo = FilaTotalATB.Recibido - (FilaTotalATB.AbonadoCtaCte + FilaTotalATB.AbonadoDia + FilaTotalATB.Vuelto + FilaTotalATB.PagosDP)
            End If
            FilaTotalATB.AFecha = 0
            TotalGeneralATB.Recibido += FilaTotalATB.Recibido
            TotalGeneralATB.AbonadoCtaCte += FilaTotalATB.AbonadoCtaCte
            TotalGeneralATB.AbonadoDia += FilaTotalATB.AbonadoDia
            TotalGeneralATB.Vuelto += FilaTotalATB.Vuelto
            TotalGeneralATB.AFecha += FilaTotalATB.AFecha
            TotalGeneralATB.Anticipo += FilaTotalATB.Anticipo
            TotalGeneralATB.PagosDP += FilaTotalATB.PagosDP

            ' DEP classifies rows like CHV but treats Anticipo differently below.
            FilasDatos = clsCaja.Datos.Select("TIDP='DEP'")
            NUDPAnterior = ""
            FilaTotalDEP = New _Totales
            For Each fila In FilasDatos
                If fila.Item("NUDP") <> NUDPAnterior Then
                    NUDPAnterior = fila.Item("NUDP")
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
            ' The ANTICIPO sum is kept whenever it is nonzero. With ANTICIPO rows totalling 40 and
            ' a remainder of 60, 40 is shown; with no such rows, 60 is shown.
            If FilaTotalDEP.Anticipo = 0 Then
                FilaTotalDEP.Anticipo = FilaTotalDEP.Recibido - (FilaTotalDEP.AbonadoCtaCte + FilaTotalDEP.AbonadoDia + FilaTotalDEP.Vuelto + FilaTotalDEP.PagosDP)
            End If
            FilaTotalDEP.AFecha = 0
            TotalGeneralDEP.Recibido += FilaTotalDEP.Recibido
            TotalGeneralDEP.AbonadoCtaCte += FilaTotalDEP.AbonadoCtaCte
            TotalGeneralDEP.AbonadoDia += FilaTotalDEP.AbonadoDia
            TotalGeneralDEP.Vuelto += FilaTotalDEP.Vuelto
            TotalGeneralDEP.AFecha += FilaTotalDEP.AFecha
            TotalGeneralDEP.Anticipo += FilaTotalDEP.Anticipo
            TotalGeneralDEP.PagosDP += FilaTotalDEP.PagosDP

            ' The count is read just before Add, so it can address the row being added for
            ' styling.
            NroFila = DataGridView2.Rows.Count
            ' Cell order is name, type, Recibido, AbonadoDia, AbonadoCtaCte, Anticipo, Vuelto,
            ' AFecha, PagosDP, and it must match the grid's column order.
            DataGridView2.Rows.Add(clsTablaSucu.NOKOSU, "CHV", FilaTotalCHV.Recibido, FilaTotalCHV.AbonadoDia, FilaTotalCHV.AbonadoCtaCte, FilaTotalCHV.Anticipo, FilaTotalCHV.Vuelto, FilaTotalCHV.AFecha, FilaTotalCHV.PagosDP)
            ' Only the first row of a branch carries its name and a coloured name cell.
            DataGridView2.Rows.Item(NroFila).Cells(0).Style.BackColor = Color.LightBlue

            ' The following type rows leave the name cell blank, and their order is fixed at CHV,
            ' EFV, TJV, ncv, EFC, ATB, DEP.
            DataGridView2.Rows.Add("", "EFV", FilaTotalEFV.Recibido, FilaTotalEFV.AbonadoDia, FilaTotalEFV.AbonadoCtaCte, FilaTotalEFV.Anticipo, FilaTotalEFV.Vuelto, FilaTotalEFV.AFecha, FilaTotalEFV.PagosDP)
            DataGridView2.Rows.Add("", "TJV", FilaTotalTJV.Recibido, FilaTotalTJV.AbonadoDia, FilaTotalTJV.AbonadoCtaCte, FilaTotalTJV.Anticipo, FilaTotalTJV.Vuelto, FilaTotalTJV.AFecha, FilaTotalTJV.PagosDP)
            DataGridView2.Rows.Add("", "ncv", FilaTotalNCV.Recibido, FilaTotalNCV.AbonadoDia, FilaTotalNCV.AbonadoCtaCte, FilaTotalNCV.Anticipo, FilaTotalNCV.Vuelto, FilaTotalNCV.AFecha, FilaTotalNCV.PagosDP)
            DataGridView2.Rows.Add("", "EFC", FilaTotalEFC.Recibido, FilaTotalEFC.AbonadoDia, FilaTotalEFC.AbonadoCtaCte, FilaTotalEFC.Anticipo, FilaTotalEFC.Vuelto, FilaTotalEFC.AFecha, FilaTotalEFC.PagosDP)
            DataGridView2.Rows.Add("", "ATB", FilaTotalATB.Recibido, FilaTotalATB.AbonadoDia, FilaTotalATB.AbonadoCtaCte, FilaTotalATB.Anticipo, FilaTotalATB.Vuelto, FilaTotalATB.AFecha, FilaTotalATB.PagosDP)
            DataGridView2.Rows.Add("", "DEP", FilaTotalDEP.Recibido, FilaTotalDEP.AbonadoDia, FilaTotalDEP.AbonadoCtaCte, FilaTotalDEP.Anticipo, FilaTotalDEP.Vuelto, FilaTotalDEP.AFecha, FilaTotalDEP.PagosDP)
            NroFila = DataGridView2.Rows.Count
            ' AFecha takes only CHV, the one type given a nonzero value.
            DataGridView2.Rows.Add("TOTALES", "", FilaTotalCHV.Recibido + FilaTotalEFV.Recibido + FilaTotalTJV.Recibido + FilaTotalNCV.Recibido + FilaTotalEFC.Recibido + FilaTotalATB.Recibido + FilaTotalDEP.Recibido, FilaTotalCHV.AbonadoDia + FilaTotalEFV.AbonadoDia + FilaTotalTJV.AbonadoDia + FilaTotalNCV.AbonadoDia + FilaTotalEFC.AbonadoDia + FilaTotalATB.AbonadoDia + FilaTotalDEP.AbonadoDia, FilaTotalCHV.AbonadoCtaCte + FilaTotalEFV.AbonadoCtaCte + FilaTotalTJV.AbonadoCtaCte + FilaTotalNCV.AbonadoCtaCte + FilaTotalEFC.AbonadoCtaCte + FilaTotalATB.AbonadoCtaCte + FilaTotalDEP.AbonadoCtaCte, FilaTotalCHV.Anticipo + FilaTotalEFV.Anticipo + FilaTotalTJV.Anticipo + FilaTotalNCV.Anticipo + FilaTotalEFC.Anticipo + FilaTotalATB.Anticipo + FilaTotalDEP.Anticipo, FilaTotalCHV.Vuelto + FilaTotalEFV.Vuelto + FilaTotalTJV.Vuelto + FilaTotalNCV.Vuelto + FilaTotalEFC.Vuelto + FilaTotalATB.Vuelto + FilaTotalDEP.Vuelto, FilaTotalCHV.AFecha, FilaTotalCHV.PagosDP + FilaTotalEFV.PagosDP + FilaTotalTJV.PagosDP + FilaTotalNCV.PagosDP + FilaTotalEFC.PagosDP + FilaTotalATB.PagosDP + FilaTotalDEP.PagosDP)
            ' The subtotal row's label is right-aligned, and every other cell is coloured below.
            DataGridView2.Rows.Item(NroFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Cells 1 to 8 cover every column except the name cell.
            For l = 1 To 8
                DataGridView2.Rows.Item(NroFila).Cells(l).Style.BackColor = Color.Blue
                DataGridView2.Rows.Item(NroFila).Cells(l).Style.ForeColor = Color.White
            Next


            ' Repaints after each branch, so rows appear as they are computed.
            Application.DoEvents()
        Next
        ' Runs once after the loop, summing every branch processed before the loop ended.
        NroFila = DataGridView2.Rows.Count
        DataGridView2.Rows.Add("TOTAL GENERAL", "CHV", TotalGeneralCHV.Recibido, TotalGeneralCHV.AbonadoDia, TotalGeneralCHV.AbonadoCtaCte, TotalGeneralCHV.Anticipo, TotalGeneralCHV.Vuelto, TotalGeneralCHV.AFecha, TotalGeneralCHV.PagosDP)
        DataGridView2.Rows.Item(NroFila).Cells(0).Style.BackColor = Color.LightGreen
        DataGridView2.Rows.Add("", "EFV", TotalGeneralEFV.Recibido, TotalGeneralEFV.AbonadoDia, TotalGeneralEFV.AbonadoCtaCte, TotalGeneralEFV.Anticipo, TotalGeneralEFV.Vuelto, TotalGeneralEFV.AFecha, TotalGeneralEFV.PagosDP)
        DataGridView2.Rows.Add("", "TJV", TotalGeneralTJV.Recibido, TotalGeneralTJV.AbonadoDia, TotalGeneralTJV.AbonadoCtaCte, TotalGeneralTJV.Anticipo, TotalGeneralTJV.Vuelto, TotalGeneralTJV.AFecha, TotalGeneralTJV.PagosDP)
        DataGridView2.Rows.Add("", "ncv", TotalGeneralNCV.Recibido, TotalGeneralNCV.AbonadoDia, TotalGeneralNCV.AbonadoCtaCte, TotalGeneralNCV.Anticipo, TotalGeneralNCV.Vuelto, TotalGeneralNCV.AFecha, TotalGeneralNCV.PagosDP)
        DataGridView2.Rows.Add("", "EFC", TotalGeneralEFC.Recibido, TotalGeneralEFC.AbonadoDia, TotalGeneralEFC.AbonadoCtaCte, TotalGeneralEFC.Anticipo, TotalGeneralEFC.Vuelto, TotalGeneralEFC.AFecha, TotalGeneralEFC.PagosDP)
        DataGridView2.Rows.Add("", "ATB", TotalGeneralATB.Recibido, TotalGeneralATB.AbonadoDia, TotalGeneralATB.AbonadoCtaCte, TotalGeneralATB.Anticipo, TotalGeneralATB.Vuelto, TotalGeneralATB.AFecha, TotalGeneralATB.PagosDP)
        DataGridView2.Rows.Add("", "DEP", TotalGeneralDEP.Recibido, TotalGeneralDEP.AbonadoDia, TotalGeneralDEP.AbonadoCtaCte, TotalGeneralDEP.Anticipo, TotalGeneralDEP.Vuelto, TotalGeneralDEP.AFecha, TotalGeneralDEP.PagosDP)
        NroFila = DataGridView2.Rows.Count
        ' Built the same way as the branch subtotal, with AFecha again taken from CHV alone.
        DataGridView2.Rows.Add("TOTALES", "", TotalGeneralCHV.Recibido + TotalGeneralEFV.Recibido + TotalGeneralTJV.Recibido + TotalGeneralNCV.Recibido + TotalGeneralEFC.Recibido + TotalGeneralATB.Recibido + TotalGeneralDEP.Recibido, TotalGeneralCHV.AbonadoDia + TotalGeneralEFV.AbonadoDia + TotalGeneralTJV.AbonadoDia + TotalGeneralNCV.AbonadoDia + TotalGeneralEFC.AbonadoDia + TotalGeneralATB.AbonadoDia + TotalGeneralDEP.AbonadoDia, TotalGeneralCHV.AbonadoCtaCte + TotalGeneralEFV.AbonadoCtaCte + TotalGeneralTJV.AbonadoCtaCte + TotalGeneralNCV.AbonadoCtaCte + TotalGeneralEFC.AbonadoCtaCte + TotalGeneralATB.AbonadoCtaCte + TotalGeneralDEP.AbonadoCtaCte, TotalGeneralCHV.Anticipo + TotalGeneralEFV.Anticipo + TotalGeneralTJV.Anticipo + TotalGeneralNCV.Anticipo + TotalGeneralEFC.Anticipo + TotalGeneralATB.Anticipo + TotalGeneralDEP.Anticipo, TotalGeneralCHV.Vuelto + TotalGeneralEFV.Vuelto + TotalGeneralTJV.Vuelto + TotalGeneralNCV.Vuelto + TotalGeneralEFC.Vuelto + TotalGeneralATB.Vuelto + TotalGeneralDEP.Vuelto, TotalGeneralCHV.AFecha, TotalGeneralCHV.PagosDP + TotalGeneralEFV.PagosDP + TotalGeneralTJV.PagosDP + TotalGeneralNCV.PagosDP + TotalGeneralEFC.PagosDP + TotalGeneralATB.PagosDP + TotalGeneralDEP.PagosDP)
        DataGridView2.Rows.Item(NroFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Green instead of blue marks this as the overall total rather than a branch subtotal.
        For l = 1 To 8
            DataGridView2.Rows.Item(NroFila).Cells(l).Style.BackColor = Color.Green
            DataGridView2.Rows.Item(NroFila).Cells(l).Style.ForeColor = Color.White
        Next
        ' Restores the cursor only after every row has been added.
        Me.Cursor = Cursors.Default
    End Sub
End Class
