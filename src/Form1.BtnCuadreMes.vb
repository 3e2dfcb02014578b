' Routes each click on BtnCuadreMes to CuadreMes, discarding the event's sender and arguments.
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub BtnCuadreMes_Click(sender As Object, e As EventArgs) Handles BtnCuadreMes.Click
        Call CuadreMes()
    End Sub

End Class
