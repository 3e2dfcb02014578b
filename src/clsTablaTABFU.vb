''' <summary>
''' The ERP's users (table TABFU), filled by a SELECT through EjecutaQry. The row under the cursor
''' is copied into KOFU and NOKOFU.
''' </summary>
Public Class clsTablaTABFU

    Private lcl_ConnectionString As String = sConexion

    Private lcl_KOFU As String = ""
    Private lcl_NOKOFU As String = ""

    Public Datos As New DataTable
    Public oCon As New SqlClient.SqlConnection

    Public Property KOFU() As String
        Get
            Return lcl_KOFU
        End Get
        Set(ByVal Value As String)
            lcl_KOFU = Value
        End Set
    End Property

    Public Property NOKOFU() As String
        Get
            Return lcl_NOKOFU
        End Get
        Set(ByVal Value As String)
            lcl_NOKOFU = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return lcl_ConnectionString
        End Get
        Set(ByVal Value As String)
            lcl_ConnectionString = Value
            oCon.ConnectionString = Value
        End Set
    End Property

    Public Sub CargaDatos(ByVal vIndice As Integer)
        LimpiaDatos()
        If Datos.Rows.Count = 0 Or vIndice < 0 Or vIndice >= Datos.Rows.Count Then Exit Sub
        lcl_KOFU = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOFU")), "", Datos.Rows(vIndice).Item("KOFU"))
        lcl_NOKOFU = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOKOFU")), "", Datos.Rows(vIndice).Item("NOKOFU"))
    End Sub

    Private Sub LimpiaDatos()
        lcl_KOFU = ""
        lcl_NOKOFU = ""
    End Sub

    Public Sub MoveFirst()
        CargaDatos(0)
    End Sub

    ''' <summary>
    ''' Runs a SELECT into Datos and returns the rows read. An error is shown and gives 0.
    ''' </summary>
    Public Function EjecutaQry(ByVal StringQry As String) As Integer
        Dim Registros As Integer = 0
        Dim Da As New SqlClient.SqlDataAdapter(StringQry, oCon)
        Datos.Rows.Clear()
        Try
            Registros = Da.Fill(Datos)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Da.Dispose()
        oCon.Close()
        Return Registros
    End Function

End Class
