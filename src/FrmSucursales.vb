''' <summary>
''' Lets the user put the branch names in order and saves that order as a comma-separated setting.
''' On load, each name read from the TABSU table goes into the grid with its position in the saved
''' setting. The rows are then reordered by that position through pairwise swaps. The up and down
''' buttons swap the selected row's name with its neighbour's, and Aceptar writes the names back in
''' grid order.
''' </summary>
Public Class FrmSucursales


    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.Close()
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As EventArgs) Handles BtnAceptar.Click

        Dim sSucursales, sComa As String
        Dim Renglon As DataGridViewRow
        sSucursales = "" : sComa = ""
        ' The rows are walked top to bottom, so the saved string follows the order shown on
        ' screen. The comma goes before every name except the first.
        For Each Renglon In Me.DataGridView1.Rows
            sSucursales = sSucursales + sComa + CStr(Renglon.Cells(0).Value)
            sComa = ","
        Next
        My.Settings.Sucursales = sSucursales
        My.Settings.Save()
        Me.Close()

    End Sub

    Private Sub FrmSucursales_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim TABSU As clsTablaTABSU
        Dim Sucursales() As String
        Dim I, J, K As Integer
        Dim sNombre As String


        TABSU = New clsTablaTABSU
        TABSU.ConnectionString = sConexion
        ' Splitting an empty setting gives a one-element array, so the IndexOf lookup below still
        ' works.
        Sucursales = My.Settings.Sucursales.Split(","c)
        TABSU.RecargaDatosTabla()
        TABSU.MoveFirst()
        Do Until TABSU.EOF
            ' Array.IndexOf returns -1 for a name missing from the setting, which is lower than
            ' any saved position. Such names therefore rank ahead of saved ones in the reordering.
            I = Array.IndexOf(Sucursales, TABSU.NOKOSU.Trim)
            Me.DataGridView1.Rows.Add(TABSU.NOKOSU.Trim, I)
            TABSU.MoveNext()
        Loop

        For J = 1 To Me.DataGridView1.Rows.Count - 1
            For K = 0 To Me.DataGridView1.Rows.Count - 2
                ' A swap exchanges both the position and the name, so every name stays paired with
                ' its saved index.
                If Me.DataGridView1.Rows(J).Cells(1).Value < Me.DataGridView1.Rows(K).Cells(1).Value Then
                    I = CInt(Me.DataGridView1.Rows(J).Cells(1).Value)
                    Me.DataGridView1.Rows(J).Cells(1).Value = Me.DataGridView1.Rows(K).Cells(1).Value
                    Me.DataGridView1.Rows(K).Cells(1).Value = I
                    sNombre = CStr(Me.DataGridView1.Rows(J).Cells(0).Value)
                    Me.DataGridView1.Rows(J).Cells(0).Value = Me.DataGridView1.Rows(K).Cells(0).Value
                    Me.DataGridView1.Rows(K).Cells(0).Value = sNombre
                End If
            Next K
        Next J

    End Sub

  
    Private Sub BtnSubir_Click(sender As Object, e As EventArgs) Handles BtnSubir.Click
        Dim I As Integer
        Dim sNombre As String
        Dim oSuc As DataGridViewRow

        ' Only the first selected cell's row counts. The top row cannot move up.
        I = Me.DataGridView1.SelectedCells(0).RowIndex
        If I = 0 Then Exit Sub
        oSuc = Me.DataGridView1.Rows(I)
        sNombre = CStr(oSuc.Cells(0).Value)
        ' Only the name cell is swapped. The position column is left as it was, and Aceptar reads
        ' only names.
        oSuc.Cells(0).Value = Me.DataGridView1.Rows(I - 1).Cells(0).Value
        Me.DataGridView1.Rows(I - 1).Cells(0).Value = sNombre
        oSuc = Nothing
        Me.DataGridView1.Rows(I).Selected = False
        Me.DataGridView1.Rows(I - 1).Selected = True

        ' Scrolls back when the row that was moved up now sits above the first visible row.
        If Me.DataGridView1.FirstDisplayedScrollingRowIndex > I - 1 Then
            Me.DataGridView1.FirstDisplayedScrollingRowIndex = I - 1
        End If

    End Sub

    Private Sub BtnBajar_Click(sender As Object, e As EventArgs) Handles BtnBajar.Click

        Dim I As Integer
        Dim sNombre As String
        Dim oSuc As DataGridViewRow

        I = Me.DataGridView1.SelectedCells(0).RowIndex
        ' The last row cannot move down.
        If I = Me.DataGridView1.Rows.Count - 1 Then Exit Sub
        oSuc = Me.DataGridView1.Rows(I)
        sNombre = CStr(oSuc.Cells(0).Value)
        oSuc.Cells(0).Value = Me.DataGridView1.Rows(I + 1).Cells(0).Value
        Me.DataGridView1.Rows(I + 1).Cells(0).Value = sNombre
        oSuc = Nothing
        Me.DataGridView1.Rows(I).Selected = False
        Me.DataGridView1.Rows(I + 1).Selected = True

        ' Scrolls when the row that was moved down is not visible.
        If Not Me.DataGridView1.Rows(I + 1).Displayed Then
            Me.DataGridView1.FirstDisplayedScrollingRowIndex = I + 1
        End If

    End Sub
End Class
