' Builds a daily sales summary per branch in DataGridView1 and routes the grid's content to
' export. Consultar reads the branch names listed in My.Settings.Sucursales and runs one aggregate
' query per branch against MAEEDO for the date in DateTimePicker1. It appends a five-row block per
' branch and adds each figure to running totals, which become a final five-row grand-total block.
' ConsultaMes and the visibility of DataGridView2 are state shared with BtnExportar_Click, which
' uses them to choose between ExportaCierre and Exportar. Form1_Load requires a non-empty Usuario
' after the login dialog, or the whole application ends.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Procedimientos"

    ''' <summary>
    ''' Each branch gets a block of five rows: FACTURAS, BOLETAS, NOTAS DE CREDITO, NOTAS DE DEBITO
    ''' and SUB TOTAL. Its columns are branch name, row label, count, net, total minus net, and
    ''' total. The grand-total block at the end uses the same layout.
    ''' </summary>
    Private Sub Consultar()
        '-----------------------------------------------------------------------------------------
        Dim TablaTABSU As New clsTablaTABSU With {.ConnectionString = sConexion}
        Dim TablaResumen As New clsTablaResumen With {.ConnectionString = sConexion}
        Dim dat As Date = DateTimePicker1.Value
        ' Builds an ODBC date escape literal with zero-padded month and day, so month 3 and day 5
        ' become 03 and 05. Only rows whose FEEMDO equals this value are counted.
        Dim Fecha As String = "{d '" & dat.Year.ToString() & "-" & Format(dat.Month, "0#") & "-" & Format(dat.Day, "0#") & "'}"
        '-----------------------------------------------------------------------------------------
        Dim CantBoletas As Integer, CantFactu As Integer, Correlativo As Integer
        Dim Sucursales() As String
        Dim TotFactu As Double, NetoTFactu As Double
        Dim TotaBole As Double, NetoBole As Double
        Dim CanTNC As Integer, CanTND As Integer
        Dim Totalnc As Double, NetoNC As Double
        Dim TotalND As Double, NetoND As Double
        Dim NombreSucursal As String
        Dim KOSUSql As String
        '-----------------------------------------------------------------------------------------
        DataGridView2.Visible = False
        DataGridView3.Visible = False
        ' With ConsultaMes set to False and the two other grids hidden, BtnExportar_Click later
        ' calls Exportar(False) for this daily view.
        ConsultaMes = False
        TablaTABSU.RecargaDatosTabla()
        TablaTABSU.MoveFirst()
        '*-----------------------------------------------------------------------------------------*
        Sucursales = My.Settings.Sucursales.Split(","c)
        ' Rows are cleared before the loop so the index arithmetic on Correlativo starts from zero.
        DataGridView1.Rows.Clear()
        Application.DoEvents()
        ' Blocks appear in the order the names are listed in the settings string. A name listed
        ' twice adds a second block and is counted twice in the grand totals.
        For Each NombreSucursal In Sucursales
            TablaTABSU.Buscar(NombreSucursal, "NOKOSU")
            ' Doubles any single quote in the branch code so it can sit inside the quoted SUDO
            ' literal of the query text.
            KOSUSql = Replace(TablaTABSU.KOSU, "'", "''")
            With TablaResumen
                ' Returns a single row of twelve columns, each computed by its own subquery
                ' filtered on the same date, branch and NUDONODEFI = 0, with a different TIDO.
                ' Credit-note sums are multiplied by -1, so adding them to other sums subtracts
                ' them. Only the debit-note sums are wrapped in COALESCE, which turns the NULL
                ' that SUM gives on no matching rows into 0.
                .EjecutaQry("SELECT FACTURAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & KOSUSql & "'), NETOFACTURAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & KOSUSql & "'), TOTALFACTURAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = '" & KOSUSql & "'), BOLETAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & KOSUSql & "'), NETOBOLETAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & KOSUSql & "'), TOTALBOLETAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = '" & KOSUSql & "'), NOTASCREDITO=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & KOSUSql & "'), NETONOTASCREDITO=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & KOSUSql & "')*-1, TOTALNOTASCREDITO=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = '" & KOSUSql & "')*-1, NOTASDEBITO=(SELECT COUNT(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & KOSUSql & "'), NETONOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & KOSUSql & "'),0), TOTALNOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.NUDONODEFI = 0 AND MAEEDO.FEEMDO = " & Fecha &
                            " AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = '" & KOSUSql & "'),0)")
                .MoveFirst()
                '-----------------------------------------------------------------------------------------
                CantFactu += .FACTURAS
                TotFactu += .TOTALFACTURAS
                NetoTFactu += .NETOFACTURAS
                '-----------------------------------------------------------------------------------------
                CantBoletas += .BOLETAS
                TotaBole += .TOTALBOLETAS
                NetoBole += .NETOBOLETAS
                '-----------------------------------------------------------------------------------------
                CanTNC += .NOTASCREDITO
                NetoNC += .NETONOTASCREDITO
                Totalnc += .TOTALNOTASCREDITO
                '-----------------------------------------------------------------------------------------
                CanTND += .NOTASDEBITO
                TotalND += .TOTALNOTASDEBITO
                NetoND += .NETONOTASDEBITO
                '-----------------------------------------------------------------------------------------
                Correlativo = DataGridView1.Rows.Count
                If Correlativo < 0 Then Correlativo = 0
                ' The fifth column is total minus net, computed here rather than queried. The
                ' branch name comes from the TABSU record found by Buscar, trimmed of padding.
                DataGridView1.Rows.Add(TablaTABSU.NOKOSU.Trim, "FACTURAS", FormatNumber(.FACTURAS, 0, TriState.True), FormatNumber(.NETOFACTURAS, 0, TriState.True), FormatNumber(.TOTALFACTURAS - .NETOFACTURAS, 0, TriState.True), FormatNumber(.TOTALFACTURAS, 0, TriState.True))
                ' Clears the selection that lands on the grid's first cell after rows are added.
                DataGridView1.Rows(0).Cells(0).Selected = False
                DataGridView1.Rows.Add("", "BOLETAS", FormatNumber(.BOLETAS, 0, TriState.True), FormatNumber(.NETOBOLETAS, 0, TriState.True), FormatNumber(.TOTALBOLETAS - .NETOBOLETAS, 0, TriState.True), FormatNumber(.TOTALBOLETAS, 0, TriState.True))
                DataGridView1.Rows.Add("", "NOTAS DE CREDITO", FormatNumber(.NOTASCREDITO, 0, TriState.True), FormatNumber(.NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALNOTASCREDITO - .NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALNOTASCREDITO, 0, TriState.True))
                DataGridView1.Rows.Add("", "NOTAS DE DEBITO", FormatNumber(.NOTASDEBITO, 0, TriState.True), FormatNumber(.NETONOTASDEBITO, 0, TriState.True), FormatNumber(.TOTALNOTASDEBITO - .NETONOTASDEBITO, 0, TriState.True), FormatNumber(.TOTALNOTASDEBITO, 0, TriState.True))
                ' Credit-note net and total values are already negative, so this sum subtracts
                ' them. For example, net facturas 1000, boletas 500, credit notes -200 and debit
                ' notes 0 give a subtotal net of 1300. The count column adds all four counts,
                ' since COUNT is not negated.
                DataGridView1.Rows.Add("", "SUB TOTAL", FormatNumber(.FACTURAS + .BOLETAS + .NOTASCREDITO + .NOTASDEBITO, 0, TriState.True), FormatNumber(.NETOBOLETAS + .NETOFACTURAS + .NETONOTASDEBITO + .NETONOTASCREDITO, 0, TriState.True), FormatNumber(.TOTALBOLETAS + .TOTALFACTURAS + .TOTALNOTASCREDITO + .TOTALNOTASDEBITO - (.NETOBOLETAS + .NETOFACTURAS + .NETONOTASCREDITO + .NETONOTASDEBITO), 0, TriState.True), FormatNumber(.TOTALBOLETAS + .TOTALFACTURAS + .TOTALNOTASCREDITO + .TOTALNOTASDEBITO, 0, TriState.True))
                ' Only the branch-name cell is tinted. The SUB TOTAL row's data cells get white on
                ' blue, which sets it apart from the detail rows.
                DataGridView1.Rows(Correlativo).Cells(0).Style.BackColor = Color.LightBlue
                For Columna As Integer = 1 To 5
                    DataGridView1.Rows(Correlativo + 4).Cells(Columna).Style.BackColor = Color.Blue
                    DataGridView1.Rows(Correlativo + 4).Cells(Columna).Style.ForeColor = Color.White
                Next
            End With
            ' Lets the form repaint and process input between branch queries, so the grid fills in
            ' visibly.
            Application.DoEvents()
        Next
        '*-----------------------------------------------------------------------------------*
        Correlativo = DataGridView1.Rows.Count
        ' The grand-total block reuses the per-branch layout but takes its figures from the
        ' running totals. Its first cell shows the picker date in short-date format.
        DataGridView1.Rows.Add("TOTAL " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate), "FACTURAS", FormatNumber(CantFactu, 0, TriState.True), FormatNumber(NetoTFactu, 0, TriState.True), FormatNumber(TotFactu - NetoTFactu, 0, TriState.True), FormatNumber(TotFactu, 0, TriState.True))
        DataGridView1.Rows(Correlativo).Cells(0).Style.BackColor = Color.LightGreen
        DataGridView1.Rows.Add("", "BOLETAS", FormatNumber(CantBoletas, 0, TriState.True), FormatNumber(NetoBole, 0, TriState.True), FormatNumber(TotaBole - NetoBole, 0, TriState.True), FormatNumber(TotaBole, 0, TriState.True))
        DataGridView1.Rows.Add("", "NOTAS DE CREDITO", FormatNumber(CanTNC, 0, TriState.True), FormatNumber(NetoNC, 0, TriState.True), FormatNumber(Totalnc - NetoNC, 0, TriState.True), FormatNumber(Totalnc, 0, TriState.True))
        DataGridView1.Rows.Add("", "NOTAS DE DEBITO", FormatNumber(CanTND, 0, TriState.True), FormatNumber(NetoND, 0, TriState.True), FormatNumber(TotalND - NetoND, 0, TriState.True), FormatNumber(TotalND, 0, TriState.True))
        DataGridView1.Rows.Add("", "TOTAL GENERAL", FormatNumber(CantFactu + CantBoletas + CanTNC + CanTND, 0, TriState.True), FormatNumber(NetoBole + NetoTFactu + NetoNC + NetoND, 0, TriState.True), FormatNumber(TotaBole + TotFactu + Totalnc + TotalND - (NetoBole + NetoTFactu + NetoNC + NetoND), 0, TriState.True), FormatNumber(TotaBole + TotFactu + Totalnc + TotalND, 0, TriState.True))
        '-----------------------------------------------------------------------------------------
        Correlativo = DataGridView1.Rows.Count - 1
        For Columna As Integer = 1 To 5
            DataGridView1.Rows(Correlativo).Cells(Columna).Style.BackColor = Color.Green
            DataGridView1.Rows(Correlativo).Cells(Columna).Style.ForeColor = Color.White
        Next
    End Sub

#End Region

    ''' <summary>
    ''' The right alignment is set on each column's CellTemplate, so cells added later by Consultar
    ''' inherit it. The login dialog is modal and blocks until it closes.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '-----------------------------------------------------------------------------------------
        DataGridView1.Columns(2).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(3).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(4).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(5).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        '-----------------------------------------------------------------------------------------
        LoginForm1.ShowDialog(Me)
        ' End terminates the whole application, not just this form, whenever Usuario is still
        ' empty after the login dialog.
        If Usuario = "" Then End
        '-----------------------------------------------------------------------------------------
        Me.PerformAutoScale()
    End Sub

    ''' <summary>
    ''' Converts a count of seconds since midnight into a Date holding that time of day. For
    ''' example, 45000 / 86400 = 0.5208 of a day, which gives 12:30:00. The result passes through a
    ''' long-time string and CDate, so only the time part is kept. That string is formatted and
    ''' parsed with the current culture.
    ''' </summary>
    Function EnteroAHora(ByVal EntHora As Long) As Date
        '-----------------------------------------------------------------------------------------
        Dim sHora As String
        '-----------------------------------------------------------------------------------------
        sHora = FormatDateTime(DateTime.FromOADate(EntHora / 86400), DateFormat.LongTime)
        Return CDate(sHora)
        '-----------------------------------------------------------------------------------------
    End Function

    Private Sub BtnMes_Click(sender As Object, e As System.EventArgs) Handles BtnMes.Click
        ' The wait cursor stays in place for the whole of Mes() and is reset to the default
        ' afterwards.
        Me.Cursor = Cursors.WaitCursor
        '-----------------------------------------------------------------------------------------
        Label2.Text = "Ventas del Mes:"
        '-----------------------------------------------------------------------------------------
        Mes()
        '-----------------------------------------------------------------------------------------
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub BtnExportar_Click(sender As Object, e As System.EventArgs) Handles BtnExportar.Click
        '-----------------------------------------------------------------------------------------
        If DataGridView2.Visible = True Then
            ExportaCierre()
        ElseIf DataGridView1.Visible = True Then
            ' ConsultaMes tells Exportar whether the grid holds a monthly or a daily summary.
            ' Consultar sets it to False.
            Exportar(ConsultaMes)
        End If
    End Sub

End Class
