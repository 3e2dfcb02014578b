''' <summary>
''' The branches (table TABSU): loaded whole by RecargaDatosTabla, walked with MoveFirst, MoveNext
''' and EOF, or looked up by Buscar. The row under the cursor is copied into KOSU and NOKOSU.
''' </summary>
Public Class clsTablaTABSU

    Private lcl_ConnectionString As String = sConexion
    Private lcl_Indice As Integer = -1
    Private lcl_EOF As Boolean

    Private lcl_KOSU As String = ""
    Private lcl_NOKOSU As String = ""

    Public Datos As New DataTable
    Public oCon As New SqlClient.SqlConnection

    Public ReadOnly Property EOF() As Boolean
        Get
            Return lcl_EOF
        End Get
    End Property

    Public Property KOSU() As String
        Get
            Return lcl_KOSU
        End Get
        Set(ByVal Value As String)
            lcl_KOSU = Value
        End Set
    End Property

    Public Property NOKOSU() As String
        Get
            Return lcl_NOKOSU
        End Get
        Set(ByVal Value As String)
            lcl_NOKOSU = Value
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
        ' An empty table or an index out of range leaves the fields empty.
        If Datos.Rows.Count = 0 Or vIndice < 0 Or vIndice >= Datos.Rows.Count Then Exit Sub
        lcl_KOSU = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOSU")), "", Datos.Rows(vIndice).Item("KOSU"))
        lcl_NOKOSU = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOKOSU")), "", Datos.Rows(vIndice).Item("NOKOSU"))
    End Sub

    Private Sub LimpiaDatos()
        lcl_KOSU = ""
        lcl_NOKOSU = ""
    End Sub

    Public Sub MoveFirst()
        If Datos.Rows.Count = 0 Then
            lcl_EOF = True
            Exit Sub
        End If
        lcl_EOF = False
        lcl_Indice = 0
        CargaDatos(lcl_Indice)
    End Sub

    Public Sub MoveNext()
        ' At the last row only EOF is set; the index and the fields stay where they are.
        If lcl_Indice >= (Datos.Rows.Count - 1) Then
            lcl_EOF = True
            Exit Sub
        End If
        lcl_EOF = False
        lcl_Indice += 1
        CargaDatos(lcl_Indice)
    End Sub

    ''' <summary>
    ''' Loads the first row whose field sCampo equals sValorClave and returns how many rows match.
    ''' The cursor does not move, and with no match the fields keep their values.
    ''' </summary>
    Public Function Buscar(ByVal sValorClave As String, ByVal sCampo As String) As Integer
        Dim BuscarRows() As DataRow = Datos.Select("[" & sCampo & "] = '" & Replace(sValorClave, "'", "''") & "'")
        If BuscarRows.Length > 0 Then
            CargaDatos(Datos.Rows.IndexOf(BuscarRows(0)))
        End If
        Return BuscarRows.Length
    End Function

    Sub RecargaDatosTabla()
        Dim Da As New SqlClient.SqlDataAdapter("SELECT * FROM TABSU", oCon)
        Datos.Clear()
        Da.Fill(Datos)
        Da.Dispose()
        oCon.Close()
        ' The cursor is set, but the fields are loaded only by a Move method or Buscar.
        lcl_Indice = If(Datos.Rows.Count > 0, 0, -1)
    End Sub

End Class
