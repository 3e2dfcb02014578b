' Builds a one-day cash reconciliation in DataGridView2 for each branch listed in the Sucursales
' setting. For each branch it loads the payment rows for the date in DateTimePicker1. It splits
' them by the TIDP types CHV, EFV, TJV, ncv, EFC, ATB and DEP into Recibido, AbonadoDia,
' AbonadoCtaCte, Anticipo, Vuelto, AFecha and PagosDP. Each type is summed into a per-branch
' _Totales value that is reset for every branch, then added into a matching grand-total value kept
' for the whole loop. Each branch gets seven type rows and a TOTALES row, and a TOTAL GENERAL
' block built from the grand totals closes the grid.
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Data.Odbc
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes its input only from DateTimePicker1 and the Sucursales setting, and writes its result
    ''' only as rows of DataGridView2, which it clears first. It switches the form to the day view
    ''' by showing DataGridView2, hiding DataGridView3 and clearing ConsultaMes.
    ''' </summary>
    Private Sub CuadreDia()
        Dim oCaja As New clsTablaQUERYCAJADIA
        Dim oSucursal As clsTablaTABSU
        Dim aSucursal As String
        ' The setting is split on commas without trimming, so each piece, spaces included, is the
        ' exact value looked up in NOKOSU below. An empty setting yields one empty entry.
        Dim sSucursal = My.Settings.Sucursales
        Dim vSucursal() As String = sSucursal.Split(",")
        oSucursal = New clsTablaTABSU With {.ConnectionString = sConexion}
        ' The wait cursor stays until the last line of the method puts back the default.
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Cuadre del Dia:"
        DataGridView2.Visible = True
        DataGridView3.Visible = False
        ConsultaMes = False

        ' The seven *Dia values hold one branch's figures and are reset at the start of each type
        ' section inside the loop. The seven *Total values only ever grow.
        Dim oChequeDia As New _Totales
        Dim oEfectivoDia As New _Totales
        Dim oTarjetaDia As New _Totales
        Dim oDepositoDia As New _Totales
        Dim oEfectivoBoleta As New _Totales
        Dim oAtb As New _Totales
        Dim oNCDia As New _Totales
        Dim oNCTotal As New _Totales
        Dim oChequeTotal As New _Totales
        Dim oEfectivoTotal As New _Totales
        Dim oDepositoTotal As New _Totales
        Dim oEfectivoBoletaTotal As New _Totales
        Dim oTarjetaTotal As New _Totales
        Dim oAtbTotal As New _Totales

        ' The branch table is loaded once. Buscar then positions it on one branch per pass, so
        ' KOSU and NOKOSU below refer to the branch just found.
        oSucursal.RecargaDatosTabla()

        DataGridView2.Rows.Clear()
        DataGridView2.Visible = True
        ' Lets the cleared grid repaint before the loop, which can take a while.
        Application.DoEvents()

        Dim sNUDPAnterior As String = ""
        Dim nLey20956 As Double = 0
        Dim nFila As Integer
        For Each aSucursal In vSucursal
            ' The setting holds branch names: the entry is found by its NOKOSU column, and its
            ' trimmed KOSU code is what filters the query.
            oSucursal.Buscar(aSucursal, "NOKOSU")
            oCaja.Sucursal = oSucursal.KOSU.Trim
            ' Start and end are the same picked date, so each load covers a single day for one
            ' branch.
            oCaja.FechaInicial = DateTimePicker1.Value
            oCaja.FechaFinal = DateTimePicker1.Value
            oCaja.RecargaDatosTabla()
            ' A first load that failed leaves no columns to select from.
            If oCaja.Datos.Columns.Count = 0 Then Exit For
            'Totales Cheques
            Dim aRows() As DataRow = oCaja.Datos.Select("TIDP='CHV'")
            sNUDPAnterior = ""
            ' Reset so the previous branch's cheque figures are not carried into this one.
            oChequeDia = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                ' A payment appears on one row per document it is applied to. Its VADP is
                ' therefore added to Recibido only when NUDP differs from the previous row.
                ' Example: rows of NUDP 10 with VADP 1000 and VAASDP2 600 and 300 give Recibido
                ' 1000, not 2000. The same NUDP is counted again if its rows are not adjacent.
                If aRow("NUDP") <> sNUDPAnterior Then
                    sNUDPAnterior = aRow("NUDP")
                    oChequeDia.Recibido += aRow("VADP")
                End If
                ' Rows marked ANTICIPO add their whole VADP to Anticipo instead of having VAASDP2
                ' classified.
                If Trim(aRow("OTRO")) <> "ANTICIPO" Then
                    ' Null FEEMDO puts VAASDP2 in PagosDP. A FEEMDP different from FEEMDO puts it
                    ' in AbonadoCtaCte, and equal dates put it in AbonadoDia.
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
            ' Whenever it differs, Anticipo is replaced by the remainder, so it always ends equal
            ' to Recibido minus the other columns. Continuing the example, 1000 - (600 + 300 + 0 +
            ' 0) = 100.
            If oChequeDia.Anticipo <> (oChequeDia.Recibido - (oChequeDia.AbonadoCtaCte + oChequeDia.AbonadoDia + oChequeDia.Vuelto + oChequeDia.PagosDP)) Then
                oChequeDia.Anticipo = (oChequeDia.Recibido - (oChequeDia.AbonadoCtaCte + oChequeDia.AbonadoDia + oChequeDia.Vuelto + oChequeDia.PagosDP))
            End If
            ' AFecha is the VAASDP2 sum of cheque rows whose FEVEDP is after the picked date,
            ' written as a #yyyy-MM-dd# literal in the expression. Compute returns DBNull when no
            ' row matches, which becomes 0. IIf evaluates both branches, so Compute runs twice.
            oChequeDia.AFecha = IIf(IsDBNull(oCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#")), 0, oCaja.Datos.Compute("SUM(VAASDP2)", "TIDP='CHV' AND FEVEDP > #" & DateTimePicker1.Value.Year.ToString & "-" & Format(DateTimePicker1.Value.Month, "00") & "-" & Format(DateTimePicker1.Value.Day, "00") & "#"))
            ' The *Total accumulators are created once before the loop and never reset. They add
            ' up every branch for the final block.
            oChequeTotal.Recibido += oChequeDia.Recibido
            oChequeTotal.AbonadoCtaCte += oChequeDia.AbonadoCtaCte
            oChequeTotal.AbonadoDia += oChequeDia.AbonadoDia
            oChequeTotal.Vuelto += oChequeDia.Vuelto
            oChequeTotal.AFecha += oChequeDia.AFecha
            oChequeTotal.Anticipo += oChequeDia.Anticipo
            oChequeTotal.PagosDP += oChequeDia.PagosDP
            'Totales Efectivo 
            aRows = oCaja.Datos.Select("TIDP='EFV'")
            sNUDPAnterior = ""
            ' Reset for this branch's cash section.
            oEfectivoDia = Nothing
            nLey20956 = 0
            Dim nVADPAnterior As Double = 0
            For Each aRow As DataRow In aRows
                ' Cash rows count a new Recibido when either NUDP or VADP changes from the
                ' previous row. A single NUDP with two different VADP amounts therefore adds both.
                If aRow("NUDP") <> sNUDPAnterior Or nVADPAnterior <> aRow("VADP") Then
                    sNUDPAnterior = aRow("NUDP")
                    nVADPAnterior = aRow("VADP")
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
                ' Only negative LEY20956 values are summed; positive ones are ignored.
                If aRow("LEY20956") < 0 Then
                    nLey20956 += aRow("LEY20956")

                End If
            Next
            ' The remainder includes the negative LEY20956 sum, which lowers Anticipo. Example:
            ' Recibido 5000, AbonadoDia 4900, nLey20956 -20 gives 80.
            If oEfectivoDia.Anticipo <> (oEfectivoDia.Recibido - (oEfectivoDia.AbonadoCtaCte + oEfectivoDia.AbonadoDia + oEfectivoDia.Vuelto + oEfectivoDia.PagosDP) + nLey20956) Then
                oEfectivoDia.Anticipo = (oEfectivoDia.Recibido - (oEfectivoDia.AbonadoCtaCte + oEfectivoDia.AbonadoDia + oEfectivoDia.Vuelto + oEfectivoDia.PagosDP) + nLey20956)
            End If
            ' Any remainder under 100, negatives included, is shown as 0. In the example above, 80
            ' becomes 0, and -500 would also become 0.
            If oEfectivoDia.Anticipo < 100 Then oEfectivoDia.Anticipo = 0
            ' AFecha is computed only for cheques; every other type forces it to 0 before adding
            ' to its total.
            oEfectivoDia.AFecha = 0
            oEfectivoTotal.Recibido += oEfectivoDia.Recibido
            oEfectivoTotal.AbonadoCtaCte += oEfectivoDia.AbonadoCtaCte
            oEfectivoTotal.AbonadoDia += oEfectivoDia.AbonadoDia
            oEfectivoTotal.Vuelto += oEfectivoDia.Vuelto
            oEfectivoTotal.Anticipo += oEfectivoDia.Anticipo
            oEfectivoTotal.AFecha += oEfectivoDia.AFecha
            oEfectivoTotal.PagosDP += oEfectivoDia.PagosDP

            'Totales Tarjeta
            aRows = oCaja.Datos.Select("TIDP='TJV'")
            sNUDPAnterior = ""
            ' Reset for this branch's card section.
            oTarjetaDia = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                ' Cards deduplicate on NUDP alone and classify with <> like cheques.
                If aRow("NUDP") <> sNUDPAnterior Then
                    sNUDPAnterior = aRow("NUDP")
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
            ' A negative remainder is corrected by raising Recibido to at least the applied
            ' amounts. Example: Recibido 500, AbonadoDia 400, AbonadoCtaCte 200 gives -100.
            ' Recibido becomes 600, and Anticipo is recomputed as 0 when Vuelto and PagosDP are 0.
            If oTarjetaDia.Anticipo < 0 Then
                If oTarjetaDia.Recibido < oTarjetaDia.AbonadoDia + oTarjetaDia.AbonadoCtaCte Then
                    oTarjetaDia.Recibido = (oTarjetaDia.AbonadoDia + oTarjetaDia.AbonadoCtaCte)
                End If
                oTarjetaDia.Anticipo = (oTarjetaDia.Recibido - (oTarjetaDia.AbonadoCtaCte + oTarjetaDia.AbonadoDia + oTarjetaDia.Vuelto + oTarjetaDia.PagosDP))
            End If
            oTarjetaDia.AFecha = 0
            oTarjetaTotal.Recibido += oTarjetaDia.Recibido
            oTarjetaTotal.AbonadoCtaCte += oTarjetaDia.AbonadoCtaCte
            oTarjetaTotal.AbonadoDia += oTarjetaDia.AbonadoDia
            oTarjetaTotal.Vuelto += oTarjetaDia.Vuelto
            oTarjetaTotal.AFecha += oTarjetaDia.AFecha
            oTarjetaTotal.Anticipo += oTarjetaDia.Anticipo
            oTarjetaTotal.PagosDP += oTarjetaDia.PagosDP
            'Notas de Credito
            aRows = oCaja.Datos.Select("TIDP='ncv'")
            sNUDPAnterior = ""
            nVADPAnterior = 0
            oNCDia = Nothing
            nLey20956 = 0

            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> sNUDPAnterior Or nVADPAnterior <> aRow("VADP") Then
                    sNUDPAnterior = aRow("NUDP")
                    nVADPAnterior = aRow("VADP")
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
            ' Anticipo is the plain remainder. Vuelto is zeroed after it is used, so the row shows
            ' Vuelto 0 although Anticipo was already reduced by it.
            oNCDia.Anticipo = oNCDia.Recibido - (oNCDia.AbonadoCtaCte + oNCDia.AbonadoDia + oNCDia.Vuelto + oNCDia.PagosDP)
            oNCDia.Vuelto = 0
            oNCDia.AFecha = 0
            oNCTotal.Recibido += oNCDia.Recibido
            oNCTotal.AbonadoCtaCte += oNCDia.AbonadoCtaCte
            oNCTotal.AbonadoDia += oNCDia.AbonadoDia
            oNCTotal.Vuelto += oNCDia.Vuelto
            oNCTotal.AFecha += oNCDia.AFecha
            oNCTotal.Anticipo += oNCDia.Anticipo
            oNCTotal.PagosDP += oNCDia.PagosDP

            'Efectivo Contra Boleta
            aRows = oCaja.Datos.Select("TIDP='EFC'")
            sNUDPAnterior = ""
            nVADPAnterior = 0
            ' Reset for this branch's EFC section; nVADPAnterior is also reset here because it is
            ' shared with the cash and credit-note loops.
            oEfectivoBoleta = Nothing
            nLey20956 = 0
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> sNUDPAnterior Or nVADPAnterior <> aRow("VADP") Then
                    sNUDPAnterior = aRow("NUDP")
                    nVADPAnterior = aRow("VADP")
                    ' Every EFC amount is negated, so this type subtracts from the TOTALES row
                    ' instead of adding to it.
                    oEfectivoBoleta.Recibido += (aRow("VADP") * -1)
                End If
                If IsDBNull(aRow("FEEMDO")) Then
                    oEfectivoBoleta.PagosDP += (aRow("VAASDP2") * -1)
                ElseIf aRow("FEEMDP") > aRow("FEEMDO") Then
                    oEfectivoBoleta.AbonadoCtaCte += (aRow("VAASDP2") * -1)
                Else
                    oEfectivoBoleta.AbonadoDia += (aRow("VAASDP2") * -1)
                End If
                oEfectivoBoleta.Vuelto += (aRow("VAVUDP") * -1)
            Next
            oEfectivoBoleta.Anticipo = (oEfectivoBoleta.Recibido - (oEfectivoBoleta.AbonadoCtaCte + oEfectivoBoleta.AbonadoDia + oEfectivoBoleta.Vuelto + oEfectivoBoleta.PagosDP))
            ' With negated values the comparison runs in the negative range. Example: Recibido
            ' -1200, AbonadoDia -1000, AbonadoCtaCte 0 gives Anticipo -200. Since -1200 < -1000,
            ' AbonadoDia becomes -1200 and Anticipo is recomputed as 0.
            If oEfectivoBoleta.Anticipo <> 0 Then
                If oEfectivoBoleta.Recibido < oEfectivoBoleta.AbonadoDia + oEfectivoBoleta.AbonadoCtaCte Then
                    oEfectivoBoleta.AbonadoDia = (oEfectivoBoleta.Recibido - oEfectivoBoleta.AbonadoCtaCte)
                End If
                oEfectivoBoleta.Anticipo = (oEfectivoBoleta.Recibido - (oEfectivoBoleta.AbonadoCtaCte + oEfectivoBoleta.AbonadoDia + oEfectivoBoleta.Vuelto + oEfectivoBoleta.PagosDP))
            End If
            oEfectivoBoleta.AFecha = 0
            oEfectivoBoletaTotal.Recibido += oEfectivoBoleta.Recibido
            oEfectivoBoletaTotal.AbonadoCtaCte += oEfectivoBoleta.AbonadoCtaCte
            oEfectivoBoletaTotal.AbonadoDia += oEfectivoBoleta.AbonadoDia
            oEfectivoBoletaTotal.Vuelto += oEfectivoBoleta.Vuelto
            oEfectivoBoletaTotal.AFecha += oEfectivoBoleta.AFecha
            oEfectivoBoletaTotal.Anticipo += oEfectivoBoleta.Anticipo
            oEfectivoBoletaTotal.PagosDP += oEfectivoBoleta.PagosDP

            'ATB
            aRows = oCaja.Datos.Select("TIDP='ATB'")
            sNUDPAnterior = ""
            ' The ATB accumulator is reset by creating a new value rather than by assigning
            ' Nothing, and it follows the cheque rules except that AFecha is 0.
            oAtb = New _Totales
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> sNUDPAnterior Then
                    sNUDPAnterior = aRow("NUDP")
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
            ' As with cheques, Anticipo always ends as Recibido minus the applied, Vuelto and
            ' PagosDP amounts.
            If oAtb.Anticipo <> (oAtb.Recibido - (oAtb.AbonadoCtaCte + oAtb.AbonadoDia + oAtb.Vuelto + oAtb.PagosDP)) Then
                oAtb.Anticipo = (oAtb.Recibido - (oAtb.AbonadoCtaCte + oAtb.AbonadoDia + oAtb.Vuelto + oAtb.PagosDP))
            End If
            oAtb.AFecha = 0
            oAtbTotal.Recibido += oAtb.Recibido
            oAtbTotal.AbonadoCtaCte += oAtb.AbonadoCtaCte
            oAtbTotal.AbonadoDia += oAtb.AbonadoDia
            oAtbTotal.Vuelto += oAtb.Vuelto
            oAtbTotal.AFecha += oAtb.AFecha
            oAtbTotal.Anticipo += oAtb.Anticipo
            oAtbTotal.PagosDP += oAtb.PagosDP

            'DEPOSITOS Y CREDITOS
            aRows = oCaja.Datos.Select("TIDP='DEP'")
            sNUDPAnterior = ""
            ' Reset for this branch's DEP section.
            oDepositoDia = Nothing
            For Each aRow As DataRow In aRows
                If aRow("NUDP") <> sNUDPAnterior Then
                    sNUDPAnterior = aRow("NUDP")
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
            ' Deposits keep the summed VADP of their ANTICIPO rows when that sum is non-zero. Only
            ' when it is 0 is the remainder used instead.
            If oDepositoDia.Anticipo = 0 Then
                oDepositoDia.Anticipo = (oDepositoDia.Recibido - (oDepositoDia.AbonadoCtaCte + oDepositoDia.AbonadoDia + oDepositoDia.Vuelto + oDepositoDia.PagosDP))
            End If
            oDepositoDia.AFecha = 0
            oDepositoTotal.Recibido += oDepositoDia.Recibido
            oDepositoTotal.AbonadoCtaCte += oDepositoDia.AbonadoCtaCte
            oDepositoTotal.AbonadoDia += oDepositoDia.AbonadoDia
            oDepositoTotal.Vuelto += oDepositoDia.Vuelto
            oDepositoTotal.AFecha += oDepositoDia.AFecha
            oDepositoTotal.Anticipo += oDepositoDia.Anticipo
            oDepositoTotal.PagosDP += oDepositoDia.PagosDP

            ' Taken before Add so it indexes the branch's first row, whose name cell is
            ' highlighted below.
            nFila = DataGridView2.Rows.Count
            ' Cell order for every row: branch name, TIDP, Recibido, AbonadoDia, AbonadoCtaCte,
            ' Anticipo, Vuelto, AFecha, PagosDP. Only the first row of a branch carries the name.
            DataGridView2.Rows.Add(oSucursal.NOKOSU, _
                                    "CHV", _
                                    oChequeDia.Recibido, _
                                    oChequeDia.AbonadoDia, _
                                    oChequeDia.AbonadoCtaCte, _
                                    oChequeDia.Anticipo, _
                                    oChequeDia.Vuelto, _
                                    oChequeDia.AFecha, _
                                    oChequeDia.PagosDP)
            DataGridView2.Rows.Item(nFila).Cells(0).Style.BackColor = Color.LightBlue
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
                            oEfectivoBoleta.Recibido, _
                            oEfectivoBoleta.AbonadoDia, _
                            oEfectivoBoleta.AbonadoCtaCte, _
                            oEfectivoBoleta.Anticipo, _
                            oEfectivoBoleta.Vuelto, _
                            oEfectivoBoleta.AFecha, _
                            oEfectivoBoleta.PagosDP)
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

            nFila = DataGridView2.Rows.Count
            ' Each cell adds the seven types for one column. The AFecha cell takes only the cheque
            ' figure because every other type set AFecha to 0.
            DataGridView2.Rows.Add("TOTALES", "", _
                                    oChequeDia.Recibido + oEfectivoDia.Recibido + oTarjetaDia.Recibido + oNCDia.Recibido + oEfectivoBoleta.Recibido + oAtb.Recibido + oDepositoDia.Recibido, _
                                    oChequeDia.AbonadoDia + oEfectivoDia.AbonadoDia + oTarjetaDia.AbonadoDia + oNCDia.AbonadoDia + oEfectivoBoleta.AbonadoDia + oAtb.AbonadoDia + oDepositoDia.AbonadoDia, _
                                    oChequeDia.AbonadoCtaCte + oEfectivoDia.AbonadoCtaCte + oTarjetaDia.AbonadoCtaCte + oNCDia.AbonadoCtaCte + oEfectivoBoleta.AbonadoCtaCte + oAtb.AbonadoCtaCte + oDepositoDia.AbonadoCtaCte, _
                                    oChequeDia.Anticipo + oEfectivoDia.Anticipo + oTarjetaDia.Anticipo + oNCDia.Anticipo + oEfectivoBoleta.Anticipo + oAtb.Anticipo + oDepositoDia.Anticipo, _
                                    oChequeDia.Vuelto + oEfectivoDia.Vuelto + oTarjetaDia.Vuelto + oNCDia.Vuelto + oEfectivoBoleta.Vuelto + oAtb.Vuelto + oDepositoDia.Vuelto, _
                                    oChequeDia.AFecha, _
                                    oChequeDia.PagosDP + oEfectivoDia.PagosDP + oTarjetaDia.PagosDP + oNCDia.PagosDP + oEfectivoBoleta.PagosDP + oAtb.PagosDP + oDepositoDia.PagosDP)

            DataGridView2.Rows.Item(nFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Cells 1 to 8 get the blue style; cell 0 keeps its label right-aligned.
            For nColumna As Integer = 1 To 8
                DataGridView2.Rows.Item(nFila).Cells(nColumna).Style.BackColor = Color.Blue
                DataGridView2.Rows.Item(nFila).Cells(nColumna).Style.ForeColor = Color.White
            Next
            ' Repaints after each branch so rows appear as they are computed.
            Application.DoEvents()
        Next
        ' Runs after the loop. If the loop left early on a load with no columns, these grand
        ' totals cover only the branches finished before it.
        nFila = DataGridView2.Rows.Count
        ' The TOTAL GENERAL block lists the same seven types in the same order, built from the
        ' accumulators summed across all branches.
        DataGridView2.Rows.Add("TOTAL GENERAL", "CHV", oChequeTotal.Recibido, oChequeTotal.AbonadoDia, oChequeTotal.AbonadoCtaCte, oChequeTotal.Anticipo, oChequeTotal.Vuelto, oChequeTotal.AFecha, oChequeTotal.PagosDP)
        DataGridView2.Rows.Item(nFila).Cells(0).Style.BackColor = Color.LightGreen
        DataGridView2.Rows.Add("", _
                            "EFV", _
                            oEfectivoTotal.Recibido, _
                            oEfectivoTotal.AbonadoDia, _
                            oEfectivoTotal.AbonadoCtaCte, _
                            oEfectivoTotal.Anticipo, _
                            oEfectivoTotal.Vuelto, _
                            oEfectivoTotal.AFecha, _
                            oEfectivoTotal.PagosDP)
        DataGridView2.Rows.Add("", _
                        "TJV", _
                        oTarjetaTotal.Recibido, _
                        oTarjetaTotal.AbonadoDia, _
                        oTarjetaTotal.AbonadoCtaCte, _
                        oTarjetaTotal.Anticipo, _
                        oTarjetaTotal.Vuelto, _
                        oTarjetaTotal.AFecha, _
                        oTarjetaTotal.PagosDP)
        DataGridView2.Rows.Add("", "ncv", oNCTotal.Recibido, oNCTotal.AbonadoDia, oNCTotal.AbonadoCtaCte, oNCTotal.Anticipo, oNCTotal.Vuelto, oNCTotal.AFecha, oNCTotal.PagosDP)
        DataGridView2.Rows.Add("", _
                        "EFC", _
                        oEfectivoBoletaTotal.Recibido, _
                        oEfectivoBoletaTotal.AbonadoDia, _
                        oEfectivoBoletaTotal.AbonadoCtaCte, _
                        oEfectivoBoletaTotal.Anticipo, _
                        oEfectivoBoletaTotal.Vuelto, _
                        oEfectivoBoletaTotal.AFecha, _
                        oEfectivoBoletaTotal.PagosDP)
        DataGridView2.Rows.Add("", "ATB", oAtbTotal.Recibido, oAtbTotal.AbonadoDia, oAtbTotal.AbonadoCtaCte, oAtbTotal.Anticipo, oAtbTotal.Vuelto, oAtbTotal.AFecha, oAtbTotal.PagosDP)
        DataGridView2.Rows.Add("", "DEP", oDepositoTotal.Recibido, oDepositoTotal.AbonadoDia, oDepositoTotal.AbonadoCtaCte, oDepositoTotal.Anticipo, oDepositoTotal.Vuelto, oDepositoTotal.AFecha, oDepositoTotal.PagosDP)
        nFila = DataGridView2.Rows.Count
        ' The grand TOTALES row adds the seven grand totals per column; AFecha again comes only
        ' from cheques.
        DataGridView2.Rows.Add("TOTALES", _
                               "", _
                               oChequeTotal.Recibido + oEfectivoTotal.Recibido + oTarjetaTotal.Recibido + oNCTotal.Recibido + oEfectivoBoletaTotal.Recibido + oAtbTotal.Recibido + oDepositoTotal.Recibido, _
                               oChequeTotal.AbonadoDia + oEfectivoTotal.AbonadoDia + oTarjetaTotal.AbonadoDia + oNCTotal.AbonadoDia + oEfectivoBoletaTotal.AbonadoDia + oAtbTotal.AbonadoDia + oDepositoTotal.AbonadoDia, _
                               oChequeTotal.AbonadoCtaCte + oEfectivoTotal.AbonadoCtaCte + oTarjetaTotal.AbonadoCtaCte + oNCTotal.AbonadoCtaCte + oEfectivoBoletaTotal.AbonadoCtaCte + oAtbTotal.AbonadoCtaCte + oDepositoTotal.AbonadoCtaCte, _
                               oChequeTotal.Anticipo + oEfectivoTotal.Anticipo + oTarjetaTotal.Anticipo + oNCTotal.Anticipo + oEfectivoBoletaTotal.Anticipo + oAtbTotal.Anticipo + oDepositoTotal.Anticipo, _
                               oChequeTotal.Vuelto + oEfectivoTotal.Vuelto + oTarjetaTotal.Vuelto + oNCTotal.Vuelto + oEfectivoBoletaTotal.Vuelto + oAtbTotal.Vuelto + oDepositoTotal.Vuelto, _
                               oChequeTotal.AFecha, _
                               oChequeTotal.PagosDP + oEfectivoTotal.PagosDP + oTarjetaTotal.PagosDP + oNCTotal.PagosDP + oEfectivoBoletaTotal.PagosDP + oAtbTotal.PagosDP + oDepositoTotal.PagosDP)

        DataGridView2.Rows.Item(nFila).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Green marks the grand TOTALES row apart from the blue per-branch ones.
        For nColumna As Integer = 1 To 8
            DataGridView2.Rows.Item(nFila).Cells(nColumna).Style.BackColor = Color.Green
            DataGridView2.Rows.Item(nFila).Cells(nColumna).Style.ForeColor = Color.White
        Next

        ' Restores the cursor set at the start now that every row is in place.
        Me.Cursor = Cursors.Default
    End Sub


End Class
