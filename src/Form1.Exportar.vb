' Exports the form's two result grids to new, visible Excel workbooks through Office interop, and
' also paints blank branch cells in the sales grid and handles two buttons. ExportaCierre copies
' DataGridView2, the cash reconciliation, into nine columns. Exportar copies DataGridView1, the
' sales, into six columns. Both write a title in A1 and headers on row 3, then write grid row n to
' sheet row n+4, copy grid colours for branch and total rows, format the numbers, freeze panes and
' show Excel. Both read the date from DateTimePicker1, and ExportaCierre also reads the
' ConsultaMes flag.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Exportar a Excel"

    ''' <summary>
    ''' Returns before Excel is started when DataGridView2 has no rows. Grid index maps to sheet row
    ''' index+4, so with 5 grid rows the data fills rows 4 to 8, which is the Count+3 bound used for
    ''' the formatting ranges below.
    ''' </summary>
    Private Sub ExportaCierre()
        If DataGridView2.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim DesdeFecha As Date
        Dim ObjetoXLS As Excel.Application = New Excel.Application
        ' DesdeFecha is the first day of the picked month, built as a year-month-01 string and
        ' parsed by CDate. It is used only as the start date in the monthly title.
        DesdeFecha = CDate(DateTimePicker1.Value.Year.ToString & "-" & DateTimePicker1.Value.Month.ToString & "-01")

        ' The wait cursor is set after the Excel instance is created and is restored only at the
        ' end of this method.
        Me.Cursor = Cursors.WaitCursor
        Dim Libro As Excel.Workbook = ObjetoXLS.Workbooks.Add()
        Dim Hoja As Excel.Worksheet = CType(Libro.Worksheets(1), Excel.Worksheet)

        Hoja.Name = "CUADRE DE CAJAS"

        ' ConsultaMes picks the title: a range from the first of the month to the picked date, or
        ' the picked day alone.
        If ConsultaMes Then
            Hoja.Range("A1").Value = "CUADRE DEL MES DESDE EL " & FormatDateTime(DesdeFecha, DateFormat.ShortDate) _
                                     & " HASTA EL " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate)
        Else
            Hoja.Range("A1").Value = "CUADRE DEL DIA " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate)
        End If


        Hoja.Range("A1").Font.Size = 17
        Hoja.Range("A1").Font.Bold = True

        Hoja.Range("A3").Value = "SUCURSAL"
        Hoja.Range("B3").Value = "TIPO PAGO"
        Hoja.Range("C3").Value = "VALOR PAGO"
        Hoja.Range("D3").Value = "ASIG. DIA"
        Hoja.Range("E3").Value = "ASIG. CTACTE"
        Hoja.Range("F3").Value = "ANTICIPOS"
        Hoja.Range("G3").Value = "VUELTOS"
        Hoja.Range("H3").Value = "CHEQUES A FECHA"
        Hoja.Range("I3").Value = "PAGOS A DP"

        'BOLD
        Hoja.Range("A3:I3").Font.Bold = True
        'CENTRADO
        Hoja.Range("A3:I3").HorizontalAlignment = Excel.Constants.xlCenter

        Dim fila As DataGridViewRow
        For Each fila In DataGridView2.Rows
            Hoja.Range("A" & (fila.Index + 4)).Value = fila.Cells(0).Value
            ' Only non-empty branch cells get the grid's background colour. ColorTranslator.ToOle
            ' converts the .NET Color into the OLE colour value that Excel's Interior.Color
            ' expects. In VB, comparing Nothing to "" also counts as empty.
            If fila.Cells(0).Value <> "" Then
                Hoja.Range("A" & (fila.Index + 4)).Interior.Color = ColorTranslator.ToOle(fila.Cells(0).Style.BackColor)
            End If
            Hoja.Range("B" & (fila.Index + 4)).Value = fila.Cells(1).Value


            If IsNumeric(fila.Cells("ValorPago").Value) Then
                Hoja.Range("C" & (fila.Index + 4)).Value = CDbl(fila.Cells("ValorPago").Value)
                Hoja.Range("D" & (fila.Index + 4)).Value = CDbl(fila.Cells("AsigDia").Value)
                Hoja.Range("E" & (fila.Index + 4)).Value = CDbl(fila.Cells("AsigCtaCte").Value)
                Hoja.Range("F" & (fila.Index + 4)).Value = CDbl(fila.Cells("Anticipos").Value)
                Hoja.Range("G" & (fila.Index + 4)).Value = CDbl(fila.Cells("Vueltos").Value)
                Hoja.Range("H" & (fila.Index + 4)).Value = CDbl(fila.Cells("ChequesaFecha").Value)
                Hoja.Range("I" & (fila.Index + 4)).Value = CDbl(fila.Cells("PagosDP").Value)

                If InStr(fila.Cells(0).Value, "TOTALES") > 0 Then
                    Hoja.Range("A" & (fila.Index + 4) & ":I" & (fila.Index + 4)).Interior.Color = ColorTranslator.ToOle(fila.Cells("ValorPago").Style.BackColor)
                    Hoja.Range("A" & (fila.Index + 4) & ":I" & (fila.Index + 4)).Font.Color = ColorTranslator.ToOle(fila.Cells("ValorPago").Style.ForeColor)
                End If
            End If
        Next
        Hoja.Range("A4:A" & (DataGridView2.Rows.Count + 3).ToString).Font.Bold = True
        Hoja.Range("C4:I" & (DataGridView2.Rows.Count + 3).ToString).NumberFormat = "#,##0"


        ' Setting ColumnWidth on a single row-1 cell sizes the whole column.
        Hoja.Range("A1").ColumnWidth = 19
        Hoja.Range("B1").ColumnWidth = 11
        Hoja.Range("C1").ColumnWidth = 15
        Hoja.Range("D1").ColumnWidth = 15
        Hoja.Range("E1").ColumnWidth = 15
        Hoja.Range("F1").ColumnWidth = 15
        Hoja.Range("G1").ColumnWidth = 15
        Hoja.Range("H1").ColumnWidth = 16.57
        Hoja.Range("I1").ColumnWidth = 15

        ' Excel freezes the rows above and the columns left of the active cell, so selecting A4
        ' freezes rows 1 to 3 (title and headers) and no columns.
        Hoja.Range("A4").Select()
        ObjetoXLS.ActiveWindow.FreezePanes = True

        Hoja.Range("A3").Select()
        Me.Cursor = Cursors.Default
        ' The workbook is shown unsaved and left open for the user. No Excel object is closed or
        ' released in this method.
        ObjetoXLS.Visible = True
    End Sub
#End Region

    ''' <summary>
    ''' Uses the same row mapping as ExportaCierre, index+4 with Count+3 as the last row. Mensual
    ''' changes only the sheet name and title, and the monthly title states just the end date.
    ''' </summary>
    Private Sub Exportar(Optional ByVal Mensual As Boolean = False)
        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim worksheetA As Excel.Worksheet
        Dim xl As Excel.Application = New Excel.Application()
        Dim wb As Excel.Workbook = xl.Workbooks.Add()
        worksheetA = CType(wb.Worksheets(1), Excel.Worksheet)
        If Mensual Then
            worksheetA.Name = "Ventas Mes"
            worksheetA.Range("A1").Value = "VENTAS DEL MES AL " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate)
        Else
            worksheetA.Name = "Ventas Dia"
            worksheetA.Range("A1").Value = "VENTAS DEL DIA " & FormatDateTime(DateTimePicker1.Value, DateFormat.ShortDate)
        End If
        worksheetA.Range("A1").Font.Size = 17
        worksheetA.Range("A1").Font.Bold = True

        worksheetA.Range("A3").Value = "SUCURSAL"
        worksheetA.Range("B3").Value = "TIPO DOCUMENTO"
        worksheetA.Range("C3").Value = "CANT. DOC."
        worksheetA.Range("D3").Value = "MONTO NETO"
        worksheetA.Range("E3").Value = "MONTO IVA"
        worksheetA.Range("F3").Value = "MONTO TOTAL"

        'BOLD
        worksheetA.Range("A3:F3").Font.Bold = True

        Dim fila As DataGridViewRow
        For Each fila In DataGridView1.Rows

            worksheetA.Range("A" & (fila.Index + 4)).Value = fila.Cells("Sucursal").Value
            If fila.Cells("Sucursal").Value <> "" Then
                worksheetA.Range("A" & (fila.Index + 4)).Interior.Color = ColorTranslator.ToOle(fila.Cells("Sucursal").Style.BackColor)
            End If
            worksheetA.Range("B" & (fila.Index + 4)).Value = fila.Cells("TipoDocumento").Value

            If IsNumeric(fila.Cells("MontoNeto").Value) Then
                ' The document count is checked on its own and may be left blank. The three
                ' amounts are converted with CDbl whenever MontoNeto is numeric.
                If IsNumeric(fila.Cells("CantDocumentos").Value) Then worksheetA.Range("C" & (fila.Index + 4)).Value = CInt(fila.Cells("CantDocumentos").Value)
                worksheetA.Range("D" & (fila.Index + 4)).Value = CDbl(fila.Cells("MontoNeto").Value)
                worksheetA.Range("E" & (fila.Index + 4)).Value = CDbl(fila.Cells("MontoIva").Value)
                worksheetA.Range("F" & (fila.Index + 4)).Value = CDbl(fila.Cells("MontoTotal").Value)

                ' Totals are detected by "TOTAL" in TipoDocumento, which also matches "TOTALES".
                ' Colouring covers B:F only, so column A keeps its branch colour.
                If InStr(fila.Cells("TipoDocumento").Value, "TOTAL") > 0 Then
                    worksheetA.Range("B" & (fila.Index + 4) & ":F" & (fila.Index + 4)).Interior.Color = ColorTranslator.ToOle(fila.Cells("MontoNeto").Style.BackColor)
                    worksheetA.Range("B" & (fila.Index + 4) & ":F" & (fila.Index + 4)).Font.Color = ColorTranslator.ToOle(fila.Cells("MontoNeto").Style.ForeColor)
                End If
            End If
        Next

        worksheetA.Range("A4:A" & (DataGridView1.Rows.Count + 3).ToString).Font.Bold = True
        ' Starting at C means the document counts also get the thousands-separator format.
        worksheetA.Range("C4:F" & (DataGridView1.Rows.Count + 3).ToString).NumberFormat = "#,##0"


        worksheetA.Range("A1").ColumnWidth = 19
        worksheetA.Range("B1").ColumnWidth = 19
        worksheetA.Range("C1").ColumnWidth = 11
        worksheetA.Range("D1").ColumnWidth = 15
        worksheetA.Range("E1").ColumnWidth = 15
        worksheetA.Range("F1").ColumnWidth = 15


        worksheetA.Range("A4").Select()
        xl.ActiveWindow.FreezePanes = True


        xl.Visible = True
    End Sub


    ''' <summary>
    ''' Opens the branch dialog modally, owned by this form.
    ''' </summary>
    Private Sub BtnSucursales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSucursales.Click
        Dim NFrmSucursales As New FrmSucursales
        NFrmSucursales.ShowDialog(Me)
    End Sub


    ''' <summary>
    ''' Acts only on first-column cells that compare equal to "", including Nothing under VB string
    ''' comparison. Other cells paint normally.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting
        If (e.ColumnIndex = 0) AndAlso (e.Value = "") Then
            Using gridBrush As Brush = New SolidBrush(DataGridView1.GridColor), _
                   backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)

                Using gridLinePen As Pen = New Pen(gridBrush)
                    ' Clear cell
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw line (bottom border of current cell)
                    If (e.ColumnIndex = 0) And (e.Value = "") Then
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, _
                        e.CellBounds.Bottom, e.CellBounds.Right, _
                        e.CellBounds.Bottom)

                    End If

                    ' Setting Handled stops default painting, so an empty branch cell shows only
                    ' its background and a bottom line, with no text and no other borders.
                    e.Handled = True
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' All the work is done by CuadreDia.
    ''' </summary>
    Private Sub BtnCuadreDia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCuadreDia.Click
        CuadreDia()

    End Sub



End Class
