' What the tests share: rows loaded through SqlClient, clicks, grids read back, and the message
' boxes the program shows, closed and kept so that no test hangs on one.
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ayuda

    ' Runs statements through the SQL Server stand-in, as the program connects to it.
    Public Sub Ejecutar(ByVal ParamArray aSql() As String)
        Using oCon As New Data.SqlClient.SqlConnection(sConexion)
            oCon.Open()
            For Each sSql As String In aSql
                Using oCmd As New Data.SqlClient.SqlCommand(sSql, oCon)
                    oCmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ' Empties every table, so that each test sees only its own rows.
    Public Sub Limpiar()
        Ejecutar("DELETE FROM TABSU", "DELETE FROM TABFU", "DELETE FROM MAEUS", "DELETE FROM MAEEN", "DELETE FROM MAEEDO",
                 "DELETE FROM FMAEDTE", "DELETE FROM MAEDPCE", "DELETE FROM MAEDPCD")
    End Sub

    ' A click, as the user makes it: the button raises Click with its handlers. Returns the texts
    ' of the message boxes shown meanwhile.
    Public Function Pulsar(ByVal oBoton As Button) As List(Of String)
        Return Mensajes(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBoton, {EventArgs.Empty}))
    End Function

    ' Runs the action and returns the texts of the message boxes it showed, each closed at once.
    Public Function Mensajes(ByVal oAccion As Action) As List(Of String)
        Dim aTextos As New List(Of String)
        Using oReloj As New Timer With {.Interval = 50}
            AddHandler oReloj.Tick, Sub()
                                        For Each oForma As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If oForma.GetType().Name = "MessageBoxForm" Then
                                                aTextos.Add(CStr(oForma.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForma)))
                                                oForma.Close()
                                            End If
                                        Next
                                    End Sub
            oReloj.Start()
            oAccion()
        End Using
        Return aTextos
    End Function

    ' The grid's rows as text, one string array a row.
    Public Function Filas(ByVal oGrilla As DataGridView) As List(Of String())
        Return oGrilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)).ToArray()).ToList()
    End Function

    ' Starts the main window as the program does: Form1's Load shows LoginForm1, where an
    ' authorised user types the password and presses OK. The numbers are formatted invariantly.
    Public Function AbrirPrograma() As Form1
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Ejecutar("INSERT INTO TABFU (KOFU, NOKOFU, PWFU) VALUES ('JPG', 'JUAN PEREZ', '" & Clave("12345") & "')",
                 "INSERT INTO MAEUS (KOUS, KOOP) VALUES ('JPG', 'IV000110')")
        Dim oPrograma As New Form1
        Using oReloj As New Timer With {.Interval = 50}
            AddHandler oReloj.Tick, Sub()
                                        Dim oLogin As LoginForm1 = Application.OpenForms.OfType(Of LoginForm1).FirstOrDefault()
                                        If oLogin Is Nothing OrElse Not oLogin.Visible Then Exit Sub
                                        oReloj.Stop()
                                        ' The default instance may come back with the last password typed.
                                        oLogin.PasswordTextBox.Text = ""
                                        oLogin.PasswordTextBox.Text = "12345"
                                        Pulsar(oLogin.OK)
                                    End Sub
            oReloj.Start()
            Assert.Empty(Mensajes(Sub() oPrograma.Show()))
        End Using
        Return oPrograma
    End Function

    ' Presses Exportar and returns the lines of the sheet that the Excel stand-in wrote,
    ' <temp>/<sHoja>.tsv.
    Public Function Exportado(ByVal oPrograma As Form1, ByVal sHoja As String) As String()
        Dim sRuta As String = IO.Path.Combine(IO.Path.GetTempPath(), sHoja & ".tsv")
        IO.File.Delete(sRuta)
        Assert.Empty(Pulsar(oPrograma.BtnExportar))
        Return IO.File.ReadAllLines(sRuta)
    End Function

    ' A password as LoginForm1 stores it in TABFU.PWFU.
    Public Function Clave(ByVal sClave As String) As String
        Return CStr(GetType(LoginForm1).GetMethod("StringPassword", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New LoginForm1, {sClave}))
    End Function

End Module

' A test class that drives the main window, opened by its constructor through AbrirPrograma
' and closed after each test.
Public MustInherit Class ConPrograma
    Implements IDisposable

    Protected oPrograma As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        oPrograma.Dispose()
    End Sub
End Class
