' Builds a month-to-date sales summary in DataGridView1, with one block of rows per branch and a
' closing block of grand totals. For each branch name listed in a setting, it finds the branch in
' the TABSU table and runs one aggregate query over MAEEDO for that branch's code and date range.
' It writes five rows for that branch and adds the same figures into running totals, which become
' the final five rows. Each row holds a name, a document type, a count, a net amount, the total
' minus the net, and the total.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the date from DateTimePicker1 and the branch list from My.Settings.Sucursales. All
    ''' output goes to DataGridView1, which is cleared first, so each run replaces the previous
    ''' report.
    ''' </summary>
    Private Sub Mes()
        ' These counters and sums start at zero and only ever grow by each branch's figures. They
        ' feed the grand-total rows after the loop.
        Dim Facturas, Boletas As Integer
        Dim TotalFacturas, TotalBoletas, NetoFacturas, NetoBoletas As Double, NetoNotasCredito, NetoNotasDebito As Double
        Dim NotasCredito, NotasDebito As Integer
        Dim TotalNotasCredito, TotalNotasDebito As Double
        Dim NombreSucursal As String
        Dim Codigo As String
        Dim Correlativo As Integer
        Dim Sucursales() As String
        Dim TablaTABSU As New clsTablaTABSU
        TablaTABSU.ConnectionString = sConexion
        Dim TablaResumen As New clsTablaResumen
        TablaResumen.ConnectionString = sConexion
        Dim FechaFinal, FechaInicial As String
        Dim Fecha As Date

        Fecha = DateTimePicker1.Value

        ' FechaFinal is the chosen day and FechaInicial the first of its month, written as ODBC
        ' date literals. Month and day are padded to two digits, e.g. month 3 becomes "03".
        FechaFinal = "{d '" & Fecha.Year.ToString & "-" & Format(Fecha.Month, "0#") & "-" & Format(Fecha.Day, "0#") & "'}"
        ' BETWEEN in the query includes both ends, so the range runs from the first of the month
        ' through the chosen day itself.
        FechaInicial = "{d '" & Fecha.Year.ToString & "-" & Format(Fecha.Month, "0#") & "-01'}"

        DataGridView3.Visible = False
        DataGridView2.Visible = False
        ConsultaMes = True
        ' The table is reloaded and positioned at its first row before the loop starts searching
        ' it by name.
        TablaTABSU.RecargaDatosTabla()
        TablaTABSU.MoveFirst()
        ' The setting is a comma-separated list of branch names. Each piece goes to Buscar exactly
        ' as split, so the report's branch order follows the setting's order.
        Sucursales = My.Settings.Sucursales.Split(","c)

        DataGridView1.Rows.Clear()
        ' Lets the form repaint the emptied grid before the queries start.
        Application.DoEvents()

        For Each NombreSucursal In Sucursales
            ' After the search, the current TABSU row supplies both KOSU (the code used in the
            ' SQL) and NOKOSU (the name shown in the grid).
            TablaTABSU.Buscar(NombreSucursal, "NOKOSU")
            ' The code is embedded in a quoted SQL literal, so single quotes are doubled.
            Codigo = Replace(TablaTABSU.KOSU, "'", "''")

            With TablaResumen
                ' Returns one row of twelve scalar subqueries over MAEEDO. Each is filtered by
                ' NUDONODEFI = 0, the date range, the branch code, and TIDO: FCV for FACTURAS, BLV
                ' for BOLETAS, NCV for credit notes and FDV for debit notes. The NCV sums are
                ' multiplied by -1, so adding them lowers the totals. The FDV sums are wrapped in
                ' COALESCE and read 0 when the branch has none.
                .EjecutaQry("SELECT FACTURAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & Codigo & "'), NETOFACTURAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & Codigo & "'), TOTALFACTURAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & Codigo & "'), BOLETAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & Codigo & "'), NETOBOLETAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & Codigo & "'), TOTALBOLETAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & Codigo & "'), NOTASCREDITO=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & Codigo & "'), NETONOTASCREDITO=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & Codigo & "')*-1, TOTALNOTASCREDITO=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & Codigo & "')*-1, NOTASDEBITO=(SELECT COUNT(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & Codigo & "'), NETONOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & Codigo & "'),0), TOTALNOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND (MAEEDO.FEEMDO BETWEEN " & FechaInicial & " AND " & FechaFinal & ") AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & Codigo & "'),0)")
                .MoveFirst()

                Facturas += .FACTURAS
                TotalFacturas += .TOTALFACTURAS
                NetoFacturas += .NETOFACTURAS

                Boletas += .BOLETAS
                TotalBoletas += .TOTALBOLETAS
                NetoBoletas += .NETOBOLETAS

                NotasCredito += .NOTASCREDITO
                ' Net credit and debit notes accumulate as signed by the query.
                NetoNotasCredito += .NETONOTASCREDITO
                TotalNotasCredito += .TOTALNOTASCREDITO

                NotasDebito += .NOTASDEBITO
                TotalNotasDebito += .TOTALNOTASDEBITO
                NetoNotasDebito += .NETONOTASDEBITO

                ' The row count before adding gives the index of this branch's first row. The SUB
                ' TOTAL row is four rows later.
                Correlativo = DataGridView1.Rows.Count

                If Correlativo < 0 Then Correlativo = 0

                ' The middle amount is total minus net, and every figure is shown with zero
                ' decimals. For example, a net of 1000 and a total of 1190 shows 190.
                DataGridView1.Rows.Add(TablaTABSU.NOKOSU.Trim, "FACTURAS", FormatNumber(.FACTURAS, 0, TriState.True), FormatNumber(.NETOFACTURAS, 0, TriState.True), FormatNumber(.TOTALFACTURAS - .NETOFACTURAS, 0, TriState.True), FormatNumber(.TOTALFACTURAS, 0, TriState.True))
                ' Clears the default selection on the grid's first cell so it does not appear
                ' highlighted.
                DataGridView1.Rows(0).Cells(0).Selected = False
                DataGridView1.Rows.Add("", "BOLETAS", FormatNumber(.BOLETAS, 0, TriState.True), FormatNumber(.NETOBOLETAS, 0, TriState.True), FormatNumber(.TOTALBOLETAS - .NETOBOLETAS, 0, TriState.True), FormatNumber(.TOTALBOLETAS, 0, TriState.True))
                DataGridView1.Rows.Add("", "NOTAS DE CREDITO", FormatNumber(.NOTASCREDITO, 0, TriState.True), FormatNumber(.NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALNOTASCREDITO - .NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALNOTASCREDITO, 0, TriState.True))
                DataGridView1.Rows.Add("", "NOTAS DE DEBITO", FormatNumber(.NOTASDEBITO, 0, TriState.True), FormatNumber(.NETONOTASDEBITO, 0, TriState.True), FormatNumber(.TOTALNOTASDEBITO - .NETONOTASDEBITO, 0, TriState.True), FormatNumber(.TOTALNOTASDEBITO, 0, TriState.True))
                ' Sums the four types. Because credit notes arrive negative, net facturas of 1000
                ' with net credit notes of -200 gives a net of 800.
                DataGridView1.Rows.Add("", "SUB TOTAL", FormatNumber(.FACTURAS + .BOLETAS + .NOTASCREDITO + .NOTASDEBITO, 0, TriState.True), FormatNumber(.NETOBOLETAS + .NETOFACTURAS + .NETONOTASDEBITO + .NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALBOLETAS + .TOTALFACTURAS + .TOTALNOTASCREDITO + .TOTALNOTASDEBITO - (.NETOBOLETAS + .NETOFACTURAS + .NETONOTASCREDITO + .NETONOTASDEBITO), 0, TriState.True), FormatNumber(.TOTALBOLETAS + .TOTALFACTURAS + .TOTALNOTASCREDITO + .TOTALNOTASDEBITO, 0, TriState.True))

                ' Only the branch-name cell is tinted, which marks where each branch block begins.
                DataGridView1.Rows(Correlativo).Cells(0).Style.BackColor = Color.LightBlue

                For Col = 1 To 5
                    ' Correlativo + 4 is the SUB TOTAL row. Columns 1 to 5 are coloured and column
                    ' 0 stays plain.
                    DataGridView1.Rows(Correlativo + 4).Cells(Col).Style.BackColor = Color.Blue
                    DataGridView1.Rows(Correlativo + 4).Cells(Col).Style.ForeColor = Color.White
                Next

            End With

            ' Yields to the UI after each branch so the grid shows rows as they arrive.
            Application.DoEvents()
        Next

        ' Index of the first grand-total row, used below to tint its label cell.
        Correlativo = DataGridView1.Rows.Count

        ' The label uses the picker's date in short format, so the grand total is tied to the
        ' chosen day.
        DataGridView1.Rows.Add("TOTAL AL " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate), "FACTURAS", FormatNumber(Facturas, 0, TriState.True), FormatNumber(NetoFacturas, 0, TriState.True), FormatNumber(TotalFacturas - NetoFacturas, 0, TriState.True), FormatNumber(TotalFacturas, 0, TriState.True))
        DataGridView1.Rows(Correlativo).Cells(0).Style.BackColor = Color.LightGreen

        DataGridView1.Rows.Add("", "BOLETAS", FormatNumber(Boletas, 0, TriState.True), FormatNumber(NetoBoletas, 0, TriState.True), FormatNumber(TotalBoletas - NetoBoletas, 0, TriState.True), FormatNumber(TotalBoletas, 0, TriState.True))
        DataGridView1.Rows.Add("", "NOTAS DE CREDITO", FormatNumber(NotasCredito, 0, TriState.True), FormatNumber(NetoNotasCredito, 0, TriState.True), FormatNumber(TotalNotasCredito - NetoNotasCredito, 0, TriState.True), FormatNumber(TotalNotasCredito, 0, TriState.True))
        DataGridView1.Rows.Add("", "NOTAS DE DEBITO", FormatNumber(NotasDebito, 0, TriState.True), FormatNumber(NetoNotasDebito, 0, TriState.True), FormatNumber(TotalNotasDebito - NetoNotasDebito, 0, TriState.True), FormatNumber(TotalNotasDebito, 0, TriState.True))
        DataGridView1.Rows.Add("", "TOTAL GENERAL", FormatNumber(Facturas + Boletas + NotasCredito + NotasDebito, 0, TriState.True), FormatNumber(NetoBoletas + NetoFacturas + NetoNotasCredito + NetoNotasDebito, 0, TriState.True), FormatNumber(TotalBoletas + TotalFacturas + TotalNotasCredito + TotalNotasDebito - (NetoBoletas + NetoFacturas + NetoNotasCredito + NetoNotasDebito), 0, TriState.True), FormatNumber(TotalBoletas + TotalFacturas + TotalNotasCredito + TotalNotasDebito, 0, TriState.True))

        ' The last row is TOTAL GENERAL. It is styled like each SUB TOTAL but in green.
        Correlativo = DataGridView1.Rows.Count - 1

        For ColT = 1 To 5
            DataGridView1.Rows(Correlativo).Cells(ColT).Style.BackColor = Color.Green
            DataGridView1.Rows(Correlativo).Cells(ColT).Style.ForeColor = Color.White
        Next

    End Sub

End Class
