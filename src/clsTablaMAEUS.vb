''' <summary>
''' The users' permissions (table MAEUS): KOUS is the user, KOOP the permission. EjecutaQry tells
''' how many rows a SELECT finds.
''' </summary>
Public Class clsTablaMAEUS

    Private lcl_ConnectionString As String = sConexion

    Public Datos As New DataTable
    Public oCon As New SqlClient.SqlConnection

    Public Property ConnectionString() As String
        Get
            Return lcl_ConnectionString
        End Get
        Set(ByVal Value As String)
            lcl_ConnectionString = Value
            oCon.ConnectionString = Value
        End Set
    End Property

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
