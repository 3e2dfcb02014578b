' Job 1: the login against TABFU and the permission IV000110 in MAEUS.
Public Class LoginTests

    ''' <summary>
    ''' Both users have valid passwords but only JPG holds IV000110. Usuario is reset so a test sees
    ''' only its own login's effect.
    ''' </summary>
    Public Sub New()
        Limpiar()
        Ejecutar("INSERT INTO TABFU (KOFU, NOKOFU, PWFU) VALUES ('JPG', 'JUAN PEREZ', '" & Clave("12345") & "'), ('MLS', 'MARIA LOPEZ', '" & Clave("54321") & "')",
                 "INSERT INTO MAEUS (KOUS, KOOP) VALUES ('JPG', 'IV000110'), ('MLS', 'IV000001')")
        Usuario = ""
    End Sub

    ''' <summary>
    ''' Typing the password alone drives the login, with no OK click. The returned list holds the
    ''' message boxes shown meanwhile.
    ''' </summary>
    Private Shared Function Ingresar(ByVal oLogin As LoginForm1, ByVal sClave As String) As List(Of String)
        Return Mensajes(Sub() oLogin.PasswordTextBox.Text = sClave)
    End Function

    <Fact>
    Public Sub UsuarioAutorizadoEsBienvenido()
        Dim oLogin As New LoginForm1
        Assert.Empty(Ingresar(oLogin, "12345"))
        Assert.Equal("Bienvenido JUAN PEREZ", oLogin.UsernameLabel.Text)
        Assert.Equal("JPG", Usuario)
    End Sub

    <Fact>
    Public Sub ClaveDesconocidaEsRechazada()
        Dim oLogin As New LoginForm1
        Assert.Equal({"Clave desconocida por el sistema"}, Ingresar(oLogin, "99999"))
        Assert.Equal("", Usuario)
    End Sub

    <Fact>
    Public Sub UsuarioSinPermisoEsRechazado()
        Dim oLogin As New LoginForm1
        Assert.Equal({"Usted no está autorizado para ver esta información"}, Ingresar(oLogin, "54321"))
        Assert.Equal("", Usuario)
        ' A rejected user keeps the name label hidden.
        Assert.False(oLogin.UsernameLabel.Visible)
    End Sub

End Class
