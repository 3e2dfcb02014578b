' Stand-in for System.Data.OleDb.OleDbConnectionStringBuilder, which throws
' NotImplementedException under Mono. Compiled into the program as
' Cierre_Diario_Caja.OleDb.OleDbConnectionStringBuilder, with only the members that the clsTabla
' classes call. The keys are parsed and written by DbConnectionStringBuilder.
Namespace OleDb

    Public Class OleDbConnectionStringBuilder
        Inherits System.Data.Common.DbConnectionStringBuilder

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property Provider() As String
            Get
                Return Valor("Provider")
            End Get
            Set(ByVal value As String)
                Me("Provider") = value
            End Set
        End Property

        Public Property DataSource() As String
            Get
                Return Valor("Data Source")
            End Get
            Set(ByVal value As String)
                Me("Data Source") = value
            End Set
        End Property

        ' An absent key reads as an empty string.
        Private Function Valor(ByVal sClave As String) As String
            Dim oValor As Object = Nothing
            If TryGetValue(sClave, oValor) Then Return CStr(oValor)
            Return ""
        End Function
    End Class

End Namespace
