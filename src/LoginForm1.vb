''' <summary>
''' Checks a five-character password as it is typed. Once the text is exactly five characters long,
''' StringPassword transforms it and the result is looked up in TABFU. The matching user code is
''' then checked in MAEUS for the permission code IV000110. On success the shared Usuario holds that
''' code and a welcome label appears. Cancel and a failed permission check clear Usuario, while OK
''' closes the form leaving Usuario as it stands.
''' </summary>
Public Class LoginForm1

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Usuario = ""
        Me.Close()
    End Sub

    Private Sub PasswordTextBox_TextChanged(sender As Object, e As EventArgs) Handles PasswordTextBox.TextChanged
        Dim sPassword As String
        Dim qResultado As Integer
        Dim TABFU As clsTablaTABFU
        Dim MAEUS As clsTablaMAEUS

        ' The check runs only at exactly five characters, which StringPassword requires. Any other
        ' length does nothing.
        If Me.PasswordTextBox.Text.Length = 5 Then
            sPassword = StringPassword(Me.PasswordTextBox.Text)
            TABFU = New clsTablaTABFU With {.ConnectionString = sConexion}
            qResultado = TABFU.EjecutaQry("SELECT * FROM TABFU WHERE PWFU = '" & sPassword & "'")
            If qResultado = 0 Then
                MsgBox("Clave desconocida por el sistema", MsgBoxStyle.Exclamation)
            Else
                TABFU.MoveFirst()
                MAEUS = New clsTablaMAEUS With {.ConnectionString = sConexion}
                ' Single quotes in the user code are doubled before the code is placed inside the
                ' SQL literal.
                qResultado = MAEUS.EjecutaQry("SELECT * FROM MAEUS WHERE KOUS = '" & TABFU.KOFU.Trim.Replace("'", "''") & "' AND KOOP = 'IV000110'")
                If qResultado = 0 Then
                    MsgBox("Usted no está autorizado para ver esta información", MsgBoxStyle.Exclamation, "Cierre de Caja")
                    Usuario = ""
                    Me.UsernameLabel.Visible = False
                Else
                    Me.UsernameLabel.Text = "Bienvenido " & TABFU.NOKOFU.Trim
                    ' Usuario keeps the untrimmed code, although the permission query used the
                    ' trimmed one.
                    Usuario = TABFU.KOFU
                    Me.UsernameLabel.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each of the five character codes gets its own constant added and its own factor applied. The
    ''' decimal strings are joined without padding, so the result's length depends on the
    ''' characters.
    ''' </summary>
    Private Function StringPassword(ByVal sClave As String) As String

        Dim iValor1 As Integer = Asc(sClave.Chars(0))
        Dim iValor2 As Integer = Asc(sClave.Chars(1))
        Dim iValor3 As Integer = Asc(sClave.Chars(2))
        Dim iValor4 As Integer = Asc(sClave.Chars(3))
        Dim iValor5 As Integer = Asc(sClave.Chars(4))

        iValor1 = iValor1 + 17225
        iValor2 = iValor2 + 1847
        iValor2 = iValor2 * 8
        iValor3 = iValor3 + 1217
        iValor3 = iValor3 * 27
        iValor4 = iValor4 + 237
        iValor4 = iValor4 * 64
        iValor5 = iValor5 + 201
        iValor5 = iValor5 * 125

        StringPassword = iValor1.ToString + iValor2.ToString + iValor3.ToString + iValor4.ToString + iValor5.ToString

    End Function
End Class
