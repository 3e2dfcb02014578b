' Button click sets a wait cursor and a daily-sales caption, then calls Consultar before restoring
' the cursor.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub BtnConsultar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConsultar.Click
        ' Consultar runs synchronously on this thread, so the wait cursor shows for its whole
        ' duration.
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Ventas del Dia:"
        Consultar()
        Me.Cursor = Cursors.Default
    End Sub

End Class
