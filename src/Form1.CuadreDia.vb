Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Data.Odbc
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CuadreDia()
        Dim oCajaDia As New clsTablaQUERYCUADRECAJA
        Dim oCajaMes As New clsTablaQUERYCAJADIA
        Dim oSucursal As clsTablaTABSU
        Dim aSucursal As String
        Dim sSucursal = My.Settings.Sucursales
        Dim vSucursal() As String = sSucursal.Split(",")
        oSucursal = New clsTablaTABSU With {.ConnectionString = sConexion}
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Cuadre del Dia:"
        DataGridView2.Visible = True
        DataGridView3.Visible = False
        ConsultaMes = False

        Dim oChequeDia As New _Totales
        Dim oEfectivoDia As New _Totales
        Dim oTarjetaDia As New _Totales
        Dim oDepositoDia As New _Totales
        Dim oEfectivoMes As New _Totales
        Dim oAtb As New _Totales
        Dim oNCDia As New _Totales
        Dim oNCEfectivoMes As New _Totales
        Dim oNCChequeDia As New _Totales
        Dim oNCEfectivoDia As New _Totales
        Dim oDepositoDiaMes As New _Totales
        Dim oEfectivoMesSinCostoVenta As New _Totales
        Dim oTarjetaMesSinCostoVenta As New _Totales
        Dim oAtbMesSinCostoVenta As New _Totales

        ' The branch table is loaded once, and Buscar positions on one of its rows on each pass.
        oSucursal.RecargaDatosTabla()

        DataGridView2.Rows.Clear()
        DataGridView2.Visible = True
        ' DoEvents repaints the cleared grid before the long loop. It also lets other events,
        ' clicks included, run while the method is still working.
        Application.DoEvents()

        Dim foolishdp As String = ""
        Dim nLey20956 As Double = 0
        Dim cual As Integer
        For Each aSucursal In vSucursal
            ' Branches are looked up by name (NOKOSU) from the comma-separated setting. Split does
            ' not trim, so a space after a comma becomes part of the name.
            oSucursal.Buscar(aSucursal, "NOKOSU")
            oCajaMes.Sucursal = oSucursal.KOSU.Trim
            ' Equal start and end dates restrict the query to the chosen day.
            oCajaMes.FechaInicial = DateTimePicker1.Value
            oCajaMes.FechaFinal = DateTimePicker1.Value
            oCajaMes.RecargaDatosTabla()
            ' A first load that failed leaves no columns to select from.
            If oCajaMes.Datos.Columns.Count = 0 Then Exit For
            'Totales Cheques
            Dim aRows() As DataRow = oCajaMes.Datos.Select("TIDP='CHV'")
            foolishdp = ""
            ' This resets the previous branch's figures. Assigning members right after Nothing
            ' relies on _Totales being a value type, where Nothing sets every field to zero.
            oChequeDia = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                ' One payment appears on one row per document it settles, and each row repeats the
                ' full VADP, so VADP is counted once per run of equal NUDP. Only adjacent rows are
                ' merged, so the rows of one payment must come consecutively from Select. Example:
                ' a 500 cheque settling invoices of 300 and 200 gives two rows, with Recibido 500
                ' and AbonadoDia 500.
                If aRow("NUDP") <> foolishdp Then
                    foolishdp = aRow("NUDP")
                    oChequeDia.Recibido += aRow("VADP")
                End If
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    ' A row without a document date counts as PagosDP. The check comes first so
                    ' the date comparison never sees DBNull.
                    If IsDBNull(aRow("FEEMDO")) Then
                        oChequeDia.PagosDP += aRow("VAASDP2")
                    ElseIf aRow("FEEMDP") <> aRow("FEEMDO") Then
                        oChequeDia.AbonadoCtaCte += aRow("VAASDP2")
                    Else
                        oChequeDia.AbonadoDia += aRow("VAASDP2")
                    End If
                Else
                    oChequeDia.Anticipo += aRow("VADP")
                End If
                oChequeDia.Vuelto += aRow("VAVUDP")
            Next
            ' Anticipo ends as the unapplied remainder and replaces whatever the ANTICIPO rows
            ' summed. The If does nothing beyond a plain assignment. Example: Recibido 1000,
            ' AbonadoDia 600, AbonadoCtaCte 200, Vuelto 50 and PagosDP 0 give Anticipo 150.
            If oChequeDia.Anticipo <> (oChequeDia.Recibido - (oChequeDia.AbonadoCtaCte + oChequeDia.AbonadoDia + oChequeDia.Vuelto + oChequeDia.PagosDP)) Then
                oChequeDia.Anticipo = (oChequeDia.Recibido - (oChequeDia.AbonadoCtaCte + oChequeDia.AbonadoDia + oChequeDia.Vuelto + oChequeDia.PagosDP))
            End If
            ' AFecha is the part of the cheques due after the chosen day. The date is written as
            ' #yyyy-MM-dd#, a form DataTable expressions accept regardless of culture. Compute
            ' returns DBNull when no row matches, hence the 0. IIf evaluates both arguments, so
            ' the query runs twice.
            oChequeDia.AFecha = IIf(IsDBNull(oCajaMes.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#")), 0, oCajaMes.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#"))
            ' The oNC*, *MesSinCostoVenta and oDepositoDiaMes totals are created once before the
            ' loop and never reset. They add up every branch for the final block.
            oNCChequeDia.Recibido += oChequeDia.Recibido
            oNCChequeDia.AbonadoCtaCte += oChequeDia.AbonadoCtaCte
            oNCChequeDia.AbonadoDia += oChequeDia.AbonadoDia
            oNCChequeDia.Vuelto += oChequeDia.Vuelto
            oNCChequeDia.AFecha += oChequeDia.AFecha
            oNCChequeDia.Anticipo += oChequeDia.Anticipo
            oNCChequeDia.PagosDP += oChequeDia.PagosDP
            'Totales Efectivo 
            aRows = oCajaMes.Datos.Select("TIDP='EFV'")
            foolishdp = ""
            oEfectivoDia = Nothing
            nLey20956 = 0
            Dim nCambioRecibido As Double = 0
            For Each aRow As DataRow In aRows
                ' Cash also starts a new payment when VADP changes under the same NUDP. Two cash
                ' payments that share a number but differ in amount are both counted. Two adjacent
                ' ones with equal number and amount count once.
                If aRow("NUDP") <> foolishdp Or nCambioRecibido <> aRow("VADP") Then
                    foolishdp = aRow("NUDP")
                    nCambioRecibido = aRow("VADP")
                    oEfectivoDia.Recibido += aRow("VADP")
                End If
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(aRow("FEEMDO")) Then
                        oEfectivoDia.PagosDP += aRow("VAASDP2")
                    ElseIf aRow("FEEMDP") > aRow("FEEMDO") Then
                        oEfectivoDia.AbonadoCtaCte += aRow("VAASDP2")
                    Else
                        oEfectivoDia.AbonadoDia += aRow("VAASDP2")
                    End If

                Else
                    oEfectivoDia.Anticipo += aRow("VADP")
                End If
                oEfectivoDia.Vuelto += aRow("VAVUDP")
                If aRow("LEY20956") < 0 Then
                    nLey20956 += aRow("LEY20956")

                End If
            Next
            ' nLey20956 holds only negative LEY20956 values, so adding it lowers the cash advance.
            ' Example: a remainder of 1000 and LEY20956 of -3 give 997.
            If oEfectivoDia.Anticipo <> (oEfectivoDia.Recibido - (oEfectivoDia.AbonadoCtaCte + oEfectivoDia.AbonadoDia + oEfectivoDia.Vuelto + oEfectivoDia.PagosDP) + nLey20956) Then
                oEfectivoDia.Anticipo = (oEfectivoDia.Recibido - (oEfectivoDia.AbonadoCtaCte + oEfectivoDia.AbonadoDia + oEfectivoDia.Vuelto + oEfectivoDia.PagosDP) + nLey20956)
            End If
            ' Remainders under 100, including every negative one, are shown as no advance, so the
            ' cash row may be off by up to 99 or by any deficit.
            If oEfectivoDia.Anticipo < 100 Then oEfectivoDia.Anticipo = 0
            oEfectivoDia.AFecha = 0
            oNCEfectivoDia.Recibido += oEfectivoDia.Recibido
            oNCEfectivoDia.AbonadoCtaCte += oEfectivoDia.AbonadoCtaCte
            oNCEfectivoDia.AbonadoDia += oEfectivoDia.AbonadoDia
            oNCEfectivoDia.Vuelto += oEfectivoDia.Vuelto
            oNCEfectivoDia.Anticipo += oEfectivoDia.Anticipo
            oNCEfectivoDia.AFecha += oEfectivoDia.AFecha
            oNCEfectivoDia.PagosDP += oEfectivoDia.PagosDP

            'Totales Tarjeta
            aRows = oCajaMes.Datos.Select("TIDP='TJV'")
            foolishdp = ""
            oTarjetaDia = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> foolishdp Then
                    foolishdp = aRow("NUDP")
                    oTarjetaDia.Recibido += aRow("VADP")
                End If
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(aRow("FEEMDO")) Then
                        oTarjetaDia.PagosDP += aRow("VAASDP2")
                    ElseIf aRow("FEEMDP") <> aRow("FEEMDO") Then
                        oTarjetaDia.AbonadoCtaCte += aRow("VAASDP2")
                    Else
                        oTarjetaDia.AbonadoDia += aRow("VAASDP2")
                    End If
                Else
                    oTarjetaDia.Anticipo += aRow("VADP")
                End If
                oTarjetaDia.Vuelto += aRow("VAVUDP")

            Next
            ' The remainder already holds the ANTICIPO amounts, so it replaces their sum.
            oTarjetaDia.Anticipo = (oTarjetaDia.Recibido - (oTarjetaDia.AbonadoCtaCte + oTarjetaDia.AbonadoDia + oTarjetaDia.Vuelto + oTarjetaDia.PagosDP))
            ' A negative advance means more was applied than received. Recibido is raised to the
            ' applied total and the advance is recomputed. Example: Recibido 500 and AbonadoDia
            ' 700 with nothing else give -200, then Recibido 700 and Anticipo 0. If Vuelto or
            ' PagosDP is nonzero, the advance can stay negative.
            If oTarjetaDia.Anticipo < 0 Then
                If oTarjetaDia.Recibido < oTarjetaDia.AbonadoDia + oTarjetaDia.AbonadoCtaCte Then
                    oTarjetaDia.Recibido = (oTarjetaDia.AbonadoDia + oTarjetaDia.AbonadoCtaCte)
                End If
                oTarjetaDia.Anticipo = (oTarjetaDia.Recibido - (oTarjetaDia.AbonadoCtaCte + oTarjetaDia.AbonadoDia + oTarjetaDia.Vuelto + oTarjetaDia.PagosDP))
            End If
            oTarjetaDia.AFecha = 0
            oTarjetaMesSinCostoVenta.Recibido += oTarjetaDia.Recibido
            oTarjetaMesSinCostoVenta.AbonadoCtaCte += oTarjetaDia.AbonadoCtaCte
            oTarjetaMesSinCostoVenta.AbonadoDia += oTarjetaDia.AbonadoDia
            oTarjetaMesSinCostoVenta.Vuelto += oTarjetaDia.Vuelto
            oTarjetaMesSinCostoVenta.AFecha += oTarjetaDia.AFecha
            oTarjetaMesSinCostoVenta.Anticipo += oTarjetaDia.Anticipo
            oTarjetaMesSinCostoVenta.PagosDP += oTarjetaDia.PagosDP
            'Notas de Credito
            aRows = oCajaMes.Datos.Select("TIDP='ncv'")
            foolishdp = ""
            nCambioRecibido = 0
            oNCDia = Nothing
            nLey20956 = 0

            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> foolishdp Or nCambioRecibido <> aRow("VADP") Then
                    foolishdp = aRow("NUDP")
                    nCambioRecibido = aRow("VADP")
                    oNCDia.Recibido += aRow("VADP")
                End If
                If IsDBNull(aRow("FEEMDO")) Then
                    oNCDia.PagosDP += aRow("VAASDP2")
                ElseIf aRow("FEEMDP") > aRow("FEEMDO") Then
                    oNCDia.AbonadoCtaCte += aRow("VAASDP2")
                Else
                    oNCDia.AbonadoDia += aRow("VAASDP2")
                End If
                oNCDia.Vuelto += aRow("VAVUDP")
            Next
            ' Change is taken out of the credit-note remainder here. The next line then shows it
            ' as zero.
            oNCDia.Anticipo = oNCDia.Recibido - (oNCDia.AbonadoCtaCte + oNCDia.AbonadoDia + oNCDia.Vuelto + oNCDia.PagosDP)
            oNCDia.Vuelto = 0
            oNCDia.AFecha = 0
            oNCEfectivoMes.Recibido += oNCDia.Recibido
            oNCEfectivoMes.AbonadoCtaCte += oNCDia.AbonadoCtaCte
            oNCEfectivoMes.AbonadoDia += oNCDia.AbonadoDia
            oNCEfectivoMes.Vuelto += oNCDia.Vuelto
            oNCEfectivoMes.AFecha += oNCDia.AFecha
            oNCEfectivoMes.Anticipo += oNCDia.Anticipo
            oNCEfectivoMes.PagosDP += oNCDia.PagosDP

            'Efectivo Contra Boleta
            aRows = oCajaMes.Datos.Select("TIDP='EFC'")
            foolishdp = ""
            nCambioRecibido = 0
            oEfectivoMes = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> foolishdp Or nCambioRecibido <> aRow("VADP") Then
                    foolishdp = aRow("NUDP")
                    nCambioRecibido = aRow("VADP")
                    ' Every EFC amount is negated, so a row with VADP 300 adds -300 to Recibido.
                    ' The same applies to the applied amounts and to change.
                    oEfectivoMes.Recibido += (aRow("VADP") * -1)
                End If
                If IsDBNull(aRow("FEEMDO")) Then
                    oEfectivoMes.PagosDP += (aRow("VAASDP2") * -1)
                ElseIf aRow("FEEMDP") > aRow("FEEMDO") Then
                    oEfectivoMes.AbonadoCtaCte += (aRow("VAASDP2") * -1)
                Else
                    oEfectivoMes.AbonadoDia += (aRow("VAASDP2") * -1)
                End If
                oEfectivoMes.Vuelto += (aRow("VAVUDP") * -1)
            Next
            oEfectivoMes.Anticipo = (oEfectivoMes.Recibido - (oEfectivoMes.AbonadoCtaCte + oEfectivoMes.AbonadoDia + oEfectivoMes.Vuelto + oEfectivoMes.PagosDP))
            If oEfectivoMes.Anticipo <> 0 Then
                If oEfectivoMes.Recibido < oEfectivoMes.AbonadoDia + oEfectivoMes.AbonadoCtaCte Then
                    oEfectivoMes.AbonadoDia = (oEfectivoMes.Recibido - oEfectivoMes.AbonadoCtaCte)
                End If
                oEfectivoMes.Anticipo = (oEfectivoMes.Recibido - (oEfectivoMes.AbonadoCtaCte + oEfectivoMes.AbonadoDia + oEfectivoMes.Vuelto + oEfectivoMes.PagosDP))
            End If
            oEfectivoMes.AFecha = 0
            oEfectivoMesSinCostoVenta.Recibido += oEfectivoMes.Recibido
            oEfectivoMesSinCostoVenta.AbonadoCtaCte += oEfectivoMes.AbonadoCtaCte
            oEfectivoMesSinCostoVenta.AbonadoDia += oEfectivoMes.AbonadoDia
            oEfectivoMesSinCostoVenta.Vuelto += oEfectivoMes.Vuelto
            oEfectivoMesSinCostoVenta.AFecha += oEfectivoMes.AFecha
            oEfectivoMesSinCostoVenta.Anticipo += oEfectivoMes.Anticipo
            oEfectivoMesSinCostoVenta.PagosDP += oEfectivoMes.PagosDP

            'ATB
            aRows = oCajaMes.Datos.Select("TIDP='ATB'")
            foolishdp = ""
            ' This is the same per-branch reset, done with New.
            oAtb = New _Totales
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> foolishdp Then
                    foolishdp = aRow("NUDP")
                    oAtb.Recibido += aRow("VADP")
                End If
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(aRow("FEEMDO")) Then
                        oAtb.PagosDP += aRow("VAASDP2")
                    ElseIf aRow("FEEMDP") <> aRow("FEEMDO") Then
                        oAtb.AbonadoCtaCte += aRow("VAASDP2")
                    Else
                        oAtb.AbonadoDia += aRow("VAASDP2")
                    End If
                Else
                    oAtb.Anticipo += aRow("VADP")
                End If
                oAtb.Vuelto += aRow("VAVUDP")
            Next
            If oAtb.Anticipo <> (oAtb.Recibido - (oAtb.AbonadoCtaCte + oAtb.AbonadoDia + oAtb.Vuelto + oAtb.PagosDP)) Then
                oAtb.Anticipo = (oAtb.Recibido - (oAtb.AbonadoCtaCte + oAtb.AbonadoDia + oAtb.Vuelto + oAtb.PagosDP))
            End If
            oAtb.AFecha = 0
            oAtbMesSinCostoVenta.Recibido += oAtb.Recibido
            oAtbMesSinCostoVenta.AbonadoCtaCte += oAtb.AbonadoCtaCte
            oAtbMesSinCostoVenta.AbonadoDia += oAtb.AbonadoDia
            oAtbMesSinCostoVenta.Vuelto += oAtb.Vuelto
            oAtbMesSinCostoVenta.AFecha += oAtb.AFecha
            oAtbMesSinCostoVenta.Anticipo += oAtb.Anticipo
            oAtbMesSinCostoVenta.PagosDP += oAtb.PagosDP

            'DEPOSITOS Y CREDITOS
            aRows = oCajaMes.Datos.Select("TIDP='DEP'")
            foolishdp = ""
            oDepositoDia = Nothing
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> foolishdp Then
                    foolishdp = aRow("NUDP")
                    oDepositoDia.Recibido += aRow("VADP")
                End If
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    If IsDBNull(aRow("FEEMDO")) Then
                        oDepositoDia.PagosDP += aRow("VAASDP2")
                    ElseIf aRow("FEEMDP") <> aRow("FEEMDO") Then
                        oDepositoDia.AbonadoCtaCte += aRow("VAASDP2")
                    Else
                        oDepositoDia.AbonadoDia += aRow("VAASDP2")
                    End If
                Else
                    oDepositoDia.Anticipo += aRow("VADP")
                End If
                oDepositoDia.Vuelto += aRow("VAVUDP")
            Next
            ' Deposits keep the summed ANTICIPO amount when there is one. The remainder is used
            ' only when that sum is exactly zero.
            If oDepositoDia.Anticipo = 0 Then
                oDepositoDia.Anticipo = (oDepositoDia.Recibido - (oDepositoDia.AbonadoCtaCte + oDepositoDia.AbonadoDia + oDepositoDia.Vuelto + oDepositoDia.PagosDP))
            End If
            oDepositoDia.AFecha = 0
            oDepositoDiaMes.Recibido += oDepositoDia.Recibido
            oDepositoDiaMes.AbonadoCtaCte += oDepositoDia.AbonadoCtaCte
            oDepositoDiaMes.AbonadoDia += oDepositoDia.AbonadoDia
            oDepositoDiaMes.Vuelto += oDepositoDia.Vuelto
            oDepositoDiaMes.AFecha += oDepositoDia.AFecha
            oDepositoDiaMes.Anticipo += oDepositoDia.Anticipo
            oDepositoDiaMes.PagosDP += oDepositoDia.PagosDP

            ' Rows.Count read before Add is the index the new row receives, as long as the grid
            ' shows no placeholder row for user entry.
            cual = DataGridView2.Rows.Count
            DataGridView2.Rows.Add(oSucursal.NOKOSU, _
                                    "CHV", _
                                    oChequeDia.Recibido, _
                                    oChequeDia.AbonadoDia, _
                                    oChequeDia.AbonadoCtaCte, _
                                    oChequeDia.Anticipo, _
                                    oChequeDia.Vuelto, _
                                    oChequeDia.AFecha, _
                                    oChequeDia.PagosDP)
            DataGridView2.Rows.Item(cual).Cells(0).Style.BackColor = Color.LightBlue
            DataGridView2.Rows.Add("", _
                            "EFV", _
                            oEfectivoDia.Recibido, _
                            oEfectivoDia.AbonadoDia, _
                            oEfectivoDia.AbonadoCtaCte, _
                            oEfectivoDia.Anticipo, _
                            oEfectivoDia.Vuelto, _
                            oEfectivoDia.AFecha, _
                            oEfectivoDia.PagosDP)
            DataGridView2.Rows.Add("", _
                            "TJV", _
                            oTarjetaDia.Recibido, _
                            oTarjetaDia.AbonadoDia, _
                            oTarjetaDia.AbonadoCtaCte, _
                            oTarjetaDia.Anticipo, _
                            oTarjetaDia.Vuelto, _
                            oTarjetaDia.AFecha, _
                            oTarjetaDia.PagosDP)
            DataGridView2.Rows.Add("", _
                            "ncv", _
                            oNCDia.Recibido, _
                            oNCDia.AbonadoDia, _
                            oNCDia.AbonadoCtaCte, _
                            oNCDia.Anticipo, _
                            oNCDia.Vuelto, _
                            oNCDia.AFecha, _
                            oNCDia.PagosDP)
            DataGridView2.Rows.Add("", _
                            "EFC", _
                            oEfectivoMes.Recibido, _
                            oEfectivoMes.AbonadoDia, _
                            oEfectivoMes.AbonadoCtaCte, _
                            oEfectivoMes.Anticipo, _
                            oEfectivoMes.Vuelto, _
                            oEfectivoMes.AFecha, _
                            oEfectivoMes.PagosDP)
            DataGridView2.Rows.Add("", _
                            "ATB", _
                            oAtb.Recibido, _
                            oAtb.AbonadoDia, _
                            oAtb.AbonadoCtaCte, _
                            oAtb.Anticipo, _
                            oAtb.Vuelto, _
                            oAtb.AFecha, _
                            oAtb.PagosDP)
            DataGridView2.Rows.Add("", _
                            "DEP", _
                            oDepositoDia.Recibido, _
                            oDepositoDia.AbonadoDia, _
                            oDepositoDia.AbonadoCtaCte, _
                            oDepositoDia.Anticipo, _
                            oDepositoDia.Vuelto, _
                            oDepositoDia.AFecha, _
                            oDepositoDia.PagosDP)

            cual = DataGridView2.Rows.Count
            ' Only cheques carry AFecha, because every other type sets it to 0. The cheque value
            ' is therefore the branch total for that column.
            DataGridView2.Rows.Add("TOTALES", "", _
                                    oChequeDia.Recibido + oEfectivoDia.Recibido + oTarjetaDia.Recibido + oNCDia.Recibido + oEfectivoMes.Recibido + oAtb.Recibido + oDepositoDia.Recibido, _
                                    oChequeDia.AbonadoDia + oEfectivoDia.AbonadoDia + oTarjetaDia.AbonadoDia + oNCDia.AbonadoDia + oEfectivoMes.AbonadoDia + oAtb.AbonadoDia + oDepositoDia.AbonadoDia, _
                                    oChequeDia.AbonadoCtaCte + oEfectivoDia.AbonadoCtaCte + oTarjetaDia.AbonadoCtaCte + oNCDia.AbonadoCtaCte + oEfectivoMes.AbonadoCtaCte + oAtb.AbonadoCtaCte + oDepositoDia.AbonadoCtaCte, _
                                    oChequeDia.Anticipo + oEfectivoDia.Anticipo + oTarjetaDia.Anticipo + oNCDia.Anticipo + oEfectivoMes.Anticipo + oAtb.Anticipo + oDepositoDia.Anticipo, _
                                    oChequeDia.Vuelto + oEfectivoDia.Vuelto + oTarjetaDia.Vuelto + oNCDia.Vuelto + oEfectivoMes.Vuelto + oAtb.Vuelto + oDepositoDia.Vuelto, _
                                    oChequeDia.AFecha, _
                                    oChequeDia.PagosDP + oEfectivoDia.PagosDP + oTarjetaDia.PagosDP + oNCDia.PagosDP + oEfectivoMes.PagosDP + oAtb.PagosDP + oDepositoDia.PagosDP)

            DataGridView2.Rows.Item(cual).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Columns 1 to 8 are the type and the seven amounts. Column 0 only gets right
            ' alignment.
            For nColumna As Integer = 1 To 8
                DataGridView2.Rows.Item(cual).Cells(nColumna).Style.BackColor = Color.Blue
                DataGridView2.Rows.Item(cual).Cells(nColumna).Style.ForeColor = Color.White
            Next
            ' This repaints after each branch, with the same re-entrancy as above.
            Application.DoEvents()
        Next
        cual = DataGridView2.Rows.Count
        cual = DataGridView2.Rows.Count
        DataGridView2.Rows.Add("TOTAL GENERAL", "CHV", oNCChequeDia.Recibido, oNCChequeDia.AbonadoDia, oNCChequeDia.AbonadoCtaCte, oNCChequeDia.Anticipo, oNCChequeDia.Vuelto, oNCChequeDia.AFecha, oNCChequeDia.PagosDP)
        DataGridView2.Rows.Item(cual).Cells(0).Style.BackColor = Color.LightGreen
        DataGridView2.Rows.Add("", _
                            "EFV", _
                            oNCEfectivoDia.Recibido, _
                            oNCEfectivoDia.AbonadoDia, _
                            oNCEfectivoDia.AbonadoCtaCte, _
                            oNCEfectivoDia.Anticipo, _
                            oNCEfectivoDia.Vuelto, _
                            oNCEfectivoDia.AFecha, _
                            oNCEfectivoDia.PagosDP)
        DataGridView2.Rows.Add("", _
                        "TJV", _
                        oTarjetaMesSinCostoVenta.Recibido, _
                        oTarjetaMesSinCostoVenta.AbonadoDia, _
                        oTarjetaMesSinCostoVenta.AbonadoCtaCte, _
                        oTarjetaMesSinCostoVenta.Anticipo, _
                        oTarjetaMesSinCostoVenta.Vuelto, _
                        oTarjetaMesSinCostoVenta.AFecha, _
                        oTarjetaMesSinCostoVenta.PagosDP)
        DataGridView2.Rows.Add("", "ncv", oNCEfectivoMes.Recibido, oNCEfectivoMes.AbonadoDia, oNCEfectivoMes.AbonadoCtaCte, oNCEfectivoMes.Anticipo, oNCEfectivoMes.Vuelto, oNCEfectivoMes.AFecha, oNCEfectivoMes.PagosDP)
        DataGridView2.Rows.Add("", _
                        "EFC", _
                        oEfectivoMesSinCostoVenta.Recibido, _
                        oEfectivoMesSinCostoVenta.AbonadoDia, _
                        oEfectivoMesSinCostoVenta.AbonadoCtaCte, _
                        oEfectivoMesSinCostoVenta.Anticipo, _
                        oEfectivoMesSinCostoVenta.Vuelto, _
                        oEfectivoMesSinCostoVenta.AFecha, _
                        oEfectivoMesSinCostoVenta.PagosDP)
        DataGridView2.Rows.Add("", "ATB", oAtbMesSinCostoVenta.Recibido, oAtbMesSinCostoVenta.AbonadoDia, oAtbMesSinCostoVenta.AbonadoCtaCte, oAtbMesSinCostoVenta.Anticipo, oAtbMesSinCostoVenta.Vuelto, oAtbMesSinCostoVenta.AFecha, oAtbMesSinCostoVenta.PagosDP)
        DataGridView2.Rows.Add("", "DEP", oDepositoDiaMes.Recibido, oDepositoDiaMes.AbonadoDia, oDepositoDiaMes.AbonadoCtaCte, oDepositoDiaMes.Anticipo, oDepositoDiaMes.Vuelto, oDepositoDiaMes.AFecha, oDepositoDiaMes.PagosDP)
        cual = DataGridView2.Rows.Count
        ' This is the grand total across all branches, built from the accumulators rather than
        ' from the branch rows already in the grid.
        DataGridView2.Rows.Add("TOTALES", _
                               "", _
                               oNCChequeDia.Recibido + oNCEfectivoDia.Recibido + oTarjetaMesSinCostoVenta.Recibido + oNCEfectivoMes.Recibido + oEfectivoMesSinCostoVenta.Recibido + oAtbMesSinCostoVenta.Recibido + oDepositoDiaMes.Recibido, _
                               oNCChequeDia.AbonadoDia + oNCEfectivoDia.AbonadoDia + oTarjetaMesSinCostoVenta.AbonadoDia + oNCEfectivoMes.AbonadoDia + oEfectivoMesSinCostoVenta.AbonadoDia + oAtbMesSinCostoVenta.AbonadoDia + oDepositoDiaMes.AbonadoDia, _
                               oNCChequeDia.AbonadoCtaCte + oNCEfectivoDia.AbonadoCtaCte + oTarjetaMesSinCostoVenta.AbonadoCtaCte + oNCEfectivoMes.AbonadoCtaCte + oEfectivoMesSinCostoVenta.AbonadoCtaCte + oAtbMesSinCostoVenta.AbonadoCtaCte + oDepositoDiaMes.AbonadoCtaCte, _
                               oNCChequeDia.Anticipo + oNCEfectivoDia.Anticipo + oTarjetaMesSinCostoVenta.Anticipo + oNCEfectivoMes.Anticipo + oEfectivoMesSinCostoVenta.Anticipo + oAtbMesSinCostoVenta.Anticipo + oDepositoDiaMes.Anticipo, _
                               oNCChequeDia.Vuelto + oNCEfectivoDia.Vuelto + oTarjetaMesSinCostoVenta.Vuelto + oNCEfectivoMes.Vuelto + oEfectivoMesSinCostoVenta.Vuelto + oAtbMesSinCostoVenta.Vuelto + oDepositoDiaMes.Vuelto, _
                               oNCChequeDia.AFecha, _
                               oNCChequeDia.PagosDP + oNCEfectivoDia.PagosDP + oTarjetaMesSinCostoVenta.PagosDP + oNCEfectivoMes.PagosDP + oEfectivoMesSinCostoVenta.PagosDP + oAtbMesSinCostoVenta.PagosDP + oDepositoDiaMes.PagosDP)

        DataGridView2.Rows.Item(cual).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
        For nColumna As Integer = 1 To 8
            DataGridView2.Rows.Item(cual).Cells(nColumna).Style.BackColor = Color.Green
            DataGridView2.Rows.Item(cual).Cells(nColumna).Style.ForeColor = Color.White
        Next

        Me.Cursor = Cursors.Default
    End Sub


End Class
