''' <summary>
''' Reads summed amounts from table MAEDPCE for one date and one branch code, and holds one result
''' row as Double totals behind a recordset-like cursor. RecargaDatosTabla binds Fecha and Sucursal
''' as query parameters, refills the public Datos table, sets CantidadRegistros and moves the index
''' to row 0 or -1. The Move methods, the Indice setter and Buscar then call CargaDatos, which
''' zeroes every total through LimpiaDatos and copies the chosen row's columns into the fields. The
''' connection string lives in one field and is mirrored into oCon by the ConnectionString,
''' DireccionDatos and ProveedorDeDatos setters; any pending ParametrosConexion text is appended
''' once, just before the connection is used. EjecutaQry runs an arbitrary statement and picks how
''' to run it from the first six letters of the text.
''' </summary>
Public Class clsTablaQUERYCUADRECAJA


#Region " Declaraciones de Miembros "

    ''' <summary>
    ''' Starts from sConexion; the constructor replaces it with an OLE DB built string only when
    ''' this is empty.
    ''' </summary>
    Private lcl_ConnectionString As String = sConexion
    Private lcl_Tabla As String = "QUERY"
    Private lcl_DireccionDatos As String = ""
    ''' <summary>
    ''' Appended to the connection string by the next EjecutaQry or RecargaDatosTabla and then
    ''' cleared, so it takes effect exactly once.
    ''' </summary>
    Private lcl_ParametrosConexion As String
    Private lcl_ProveedorDeDatos As String = ""
    ''' <summary>
    ''' -1 means no current row; RecargaDatosTabla resets it to 0 or -1 depending on whether Datos
    ''' has rows.
    ''' </summary>
    Private lcl_Indice As Integer = -1
    ''' <summary>
    ''' Set by RecargaDatosTabla's Fill or by CuentaRegistros, not by EjecutaQry, and it is the
    ''' bound checked by the Indice setter; RecargaDatosTabla also uses -1 here as its retry
    ''' sentinel.
    ''' </summary>
    Private lcl_CantidadRegistros As Integer
    ''' <summary>
    ''' BOF and EOF change only inside the Move methods; Indice, Buscar and RecargaDatosTabla leave
    ''' them as they were.
    ''' </summary>
    Private lcl_BOF As Boolean
    Private lcl_EOF As Boolean

    ''' <summary>
    ''' Each item is added to the select command in EjecutaQry; RecargaDatosTabla builds its own
    ''' parameters and ignores this collection.
    ''' </summary>
    Private lcl_Parametros As New Collection
    'Campos de la tabla	
    Private lcl_TRANSFERENCIAS As Double
    Private lcl_DEPOSITOS As Double
    Private lcl_ANTICIPOS As Double
    Private lcl_CHEQUES As Double
    Private lcl_TARJETAS As Double
    Private lcl_DEBITO As Double
    Private lcl_CREDITO As Double
    Private lcl_INEFECTIVO As Double
    Private lcl_COBRADO As Double
    Private lcl_AJUSTE As Double
    Private lcl_VUELTO As Double
    Private lcl_LEYNEG As Double
    Private lcl_LEYPOS As Double
    Private lcl_PAGOS As Double
    Private lcl_DONACION As Double
    Private lcl_VUELTOCHEQUES As Double
    Private lcl_COBRADOCHEQUES As Double
    Private lcl_NOTASC As Double
    Private lcl_NOTASPAGADAS As Double
    ''' <summary>
    ''' Fecha and Sucursal are read only when RecargaDatosTabla builds its parameters, so they must
    ''' be set before that call.
    ''' </summary>
    Private lcl_Fecha As Date
    Private lcl_Sucursal As String

    ''' <summary>
    ''' RecargaDatosTabla replaces this object with a new DataTable, so a reference taken earlier by
    ''' a caller keeps pointing at the old, cleared table.
    ''' </summary>
    Public Datos As New DataTable
    ''' <summary>
    ''' Shared by EjecutaQry and RecargaDatosTabla; both close it at the end, so it is never left
    ''' open between calls unless an exception escapes.
    ''' </summary>
    Public oCon As New SqlClient.SqlConnection
    ''' <summary>
    ''' Set by NuevoRegistro and cleared by Cancelar; no other member of this class reads it.
    ''' </summary>
    Private lcl_Nuevo As Boolean = False


#End Region
    Property Sucursal() As String
        Get
            Return lcl_Sucursal
        End Get
        Set(ByVal Value As String)
            lcl_Sucursal = Value
        End Set
    End Property
    Property Fecha() As Date
        Get
            Return lcl_Fecha
        End Get
        Set(ByVal Value As Date)
            lcl_Fecha = Value
        End Set
    End Property

    Property Parametros() As Collection
        Get
            Return lcl_Parametros
        End Get
        Set(ByVal Value As Collection)
            lcl_Parametros = Value
        End Set
    End Property

    Property Nuevo() As Boolean
        Get
            Return lcl_Nuevo
        End Get
        Set(ByVal Value As Boolean)
            lcl_Nuevo = Value
        End Set
    End Property

    ''' <summary>
    ''' Only zeroes the totals; Datos, the index and the cursor flags stay unchanged.
    ''' </summary>
    Public Sub NuevoRegistro()
        lcl_Nuevo = True
        LimpiaDatos()
    End Sub

    ''' <summary>
    ''' The totals go back to the current row's values. The index is not changed.
    ''' </summary>
    Public Sub Cancelar()
        lcl_Nuevo = False
        LimpiaDatos()
        ' When the index is -1, CargaDatos returns right after clearing, so every total stays 0.
        CargaDatos(lcl_Indice)
    End Sub

    ''' <summary>
    ''' Counts Datos live, while CantidadRegistros only reflects the last Fill or CuentaRegistros;
    ''' after an EjecutaQry select the two can differ.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return Datos.Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF() As Boolean
        Get
            Return lcl_BOF
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return lcl_EOF
        End Get
    End Property

    Public Property Indice() As Integer
        Get
            Return lcl_Indice
        End Get
        Set(ByVal Value As Integer)

            ' Only 0 to CantidadRegistros - 1 are accepted. BOF and EOF are not updated here.
            If Value >= lcl_CantidadRegistros Or Value < 0 Then Exit Property

            lcl_Indice = Value

            ' Loads the row at once, so the totals follow the new index without a separate call.
            CargaDatos(Value)

        End Set
    End Property

    ''' <summary>
    ''' Copies the row at vIndice into the totals; a column missing from Datos, as after an
    ''' EjecutaQry select with other columns, leaves that total at 0.
    ''' </summary>
    Public Sub CargaDatos(ByVal vIndice As Integer)

        LimpiaDatos()

        ' Because the totals were cleared first, an out-of-range index such as 5 with 3 rows
        ' leaves every total 0 rather than the previous row's values.
        If Datos.Rows.Count = 0 Or vIndice < 0 Or vIndice >= Datos.Rows.Count Then Exit Sub

        ' IIf evaluates both arguments and returns Object, which is then converted to Double; a
        ' DBNull cell gives 0, and any other cell must hold a value convertible to Double.
        If Datos.Columns.Contains("TRANSFERENCIAS") = True Then lcl_TRANSFERENCIAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("TRANSFERENCIAS")), 0, Datos.Rows(vIndice).Item("TRANSFERENCIAS"))
        If Datos.Columns.Contains("DEPOSITOS") = True Then lcl_DEPOSITOS = IIf(IsDBNull(Datos.Rows(vIndice).Item("DEPOSITOS")), 0, Datos.Rows(vIndice).Item("DEPOSITOS"))
        If Datos.Columns.Contains("ANTICIPOS") = True Then lcl_ANTICIPOS = IIf(IsDBNull(Datos.Rows(vIndice).Item("ANTICIPOS")), 0, Datos.Rows(vIndice).Item("ANTICIPOS"))
        If Datos.Columns.Contains("CHEQUES") = True Then lcl_CHEQUES = IIf(IsDBNull(Datos.Rows(vIndice).Item("CHEQUES")), 0, Datos.Rows(vIndice).Item("CHEQUES"))
        If Datos.Columns.Contains("VUELTOCHEQUES") = True Then lcl_VUELTOCHEQUES = IIf(IsDBNull(Datos.Rows(vIndice).Item("VUELTOCHEQUES")), 0, Datos.Rows(vIndice).Item("VUELTOCHEQUES"))
        If Datos.Columns.Contains("TARJETAS") = True Then lcl_TARJETAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("TARJETAS")), 0, Datos.Rows(vIndice).Item("TARJETAS"))
        If Datos.Columns.Contains("DEBITO") = True Then lcl_DEBITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("DEBITO")), 0, Datos.Rows(vIndice).Item("DEBITO"))
        If Datos.Columns.Contains("CREDITO") = True Then lcl_CREDITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("CREDITO")), 0, Datos.Rows(vIndice).Item("CREDITO"))
        If Datos.Columns.Contains("INEFECTIVO") = True Then lcl_INEFECTIVO = IIf(IsDBNull(Datos.Rows(vIndice).Item("INEFECTIVO")), 0, Datos.Rows(vIndice).Item("INEFECTIVO"))
        If Datos.Columns.Contains("COBRADO") = True Then lcl_COBRADO = IIf(IsDBNull(Datos.Rows(vIndice).Item("COBRADO")), 0, Datos.Rows(vIndice).Item("COBRADO"))
        If Datos.Columns.Contains("AJUSTE") = True Then lcl_AJUSTE = IIf(IsDBNull(Datos.Rows(vIndice).Item("AJUSTE")), 0, Datos.Rows(vIndice).Item("AJUSTE"))
        If Datos.Columns.Contains("VUELTO") = True Then lcl_VUELTO = IIf(IsDBNull(Datos.Rows(vIndice).Item("VUELTO")), 0, Datos.Rows(vIndice).Item("VUELTO"))
        If Datos.Columns.Contains("LEYNEG") = True Then lcl_LEYNEG = IIf(IsDBNull(Datos.Rows(vIndice).Item("LEYNEG")), 0, Datos.Rows(vIndice).Item("LEYNEG"))
        If Datos.Columns.Contains("LEYPOS") = True Then lcl_LEYPOS = IIf(IsDBNull(Datos.Rows(vIndice).Item("LEYPOS")), 0, Datos.Rows(vIndice).Item("LEYPOS"))
        If Datos.Columns.Contains("PAGOS") = True Then lcl_PAGOS = IIf(IsDBNull(Datos.Rows(vIndice).Item("PAGOS")), 0, Datos.Rows(vIndice).Item("PAGOS"))
        If Datos.Columns.Contains("DONACION") = True Then lcl_DONACION = IIf(IsDBNull(Datos.Rows(vIndice).Item("DONACION")), 0, Datos.Rows(vIndice).Item("DONACION"))
        If Datos.Columns.Contains("COBRADOCHEQUES") = True Then lcl_COBRADOCHEQUES = IIf(IsDBNull(Datos.Rows(vIndice).Item("COBRADOCHEQUES")), 0, Datos.Rows(vIndice).Item("COBRADOCHEQUES"))
        If Datos.Columns.Contains("NOTASC") = True Then lcl_NOTASC = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOTASC")), 0, Datos.Rows(vIndice).Item("NOTASC"))
        If Datos.Columns.Contains("NOTASPAGADAS") = True Then lcl_NOTASPAGADAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOTASPAGADAS")), 0, Datos.Rows(vIndice).Item("NOTASPAGADAS"))

    End Sub

    ''' <summary>
    ''' At the last row the index and totals stay put and only EOF is raised; e.g. 3 rows and index
    ''' 2 gives 2 &gt;= 2, and an empty table with index -1 gives -1 &gt;= -1.
    ''' </summary>
    Public Sub MoveNext()
        If lcl_Indice >= Datos.Rows.Count - 1 Then
            lcl_BOF = False
            lcl_EOF = True
            Exit Sub
        End If

        lcl_BOF = False
        lcl_EOF = False
        ' The increment comes before CargaDatos so the loaded row is the new one.
        lcl_Indice += 1

        CargaDatos(lcl_Indice)

    End Sub

    ''' <summary>
    ''' At index 0, or -1 when nothing is loaded, only BOF is raised and the totals are kept.
    ''' </summary>
    Public Sub MovePrevious()
        If lcl_Indice <= 0 Then
            lcl_BOF = True
            lcl_EOF = False
            Exit Sub
        End If

        lcl_EOF = False
        lcl_BOF = False
        lcl_Indice -= 1

        CargaDatos(lcl_Indice)

    End Sub

    ''' <summary>
    ''' On an empty table both flags are raised and the index is left as it was.
    ''' </summary>
    Public Sub MoveLast()
        If Datos.Rows.Count = 0 Then
            lcl_BOF = True
            lcl_EOF = True
            Exit Sub
        End If

        lcl_BOF = False
        lcl_EOF = False
        lcl_Indice = Datos.Rows.Count - 1

        CargaDatos(lcl_Indice)

    End Sub

    ''' <summary>
    ''' Same empty-table rule as MoveLast; otherwise row 0 becomes current and is loaded.
    ''' </summary>
    Public Sub MoveFirst()
        If Datos.Rows.Count = 0 Then
            lcl_BOF = True
            lcl_EOF = True
            Exit Sub
        End If

        lcl_BOF = False
        lcl_EOF = False
        lcl_Indice = 0

        CargaDatos(lcl_Indice)

    End Sub

    ''' <summary>
    ''' Resets only the Double totals; Fecha, Sucursal, the index and Datos are kept, so a reload
    ''' uses the same parameters.
    ''' </summary>
    Private Sub LimpiaDatos()

        lcl_TRANSFERENCIAS = 0.0
        lcl_DEPOSITOS = 0.0
        lcl_ANTICIPOS = 0.0
        lcl_CHEQUES = 0.0
        lcl_VUELTOCHEQUES = 0.0
        lcl_TARJETAS = 0.0
        lcl_DEBITO = 0.0
        lcl_CREDITO = 0.0
        lcl_INEFECTIVO = 0.0
        lcl_COBRADO = 0.0
        lcl_AJUSTE = 0.0
        lcl_VUELTO = 0.0
        lcl_LEYNEG = 0.0
        lcl_LEYPOS = 0.0
        lcl_PAGOS = 0.0
        lcl_DONACION = 0.0
        lcl_COBRADOCHEQUES = 0.0
        lcl_NOTASC = 0.0
        lcl_NOTASPAGADAS = 0.0

    End Sub

    'Declaraciones de propiedades
    Property NOTASPAGADAS() As Double
        Get
            ' Setters change only the field; nothing is written back to Datos or the database, and
            ' the next CargaDatos or LimpiaDatos overwrites the value.
            Return lcl_NOTASPAGADAS
        End Get
        Set(ByVal Value As Double)
            lcl_NOTASPAGADAS = Value
        End Set
    End Property
    Property NOTASC() As Double
        Get
            Return lcl_NOTASC
        End Get
        Set(ByVal Value As Double)
            lcl_NOTASC = Value
        End Set
    End Property
    Property COBRADOCHEQUES() As Double
        Get
            Return lcl_COBRADOCHEQUES
        End Get
        Set(ByVal Value As Double)
            lcl_COBRADOCHEQUES = Value
        End Set
    End Property
    Property VUELTOCHEQUES() As Double
        Get
            Return lcl_VUELTOCHEQUES
        End Get
        Set(ByVal Value As Double)
            lcl_VUELTOCHEQUES = Value
        End Set
    End Property
    Property TRANSFERENCIAS() As Double
        Get
            Return lcl_TRANSFERENCIAS
        End Get
        Set(ByVal Value As Double)
            lcl_TRANSFERENCIAS = Value
        End Set
    End Property
    Property DEPOSITOS() As Double
        Get
            Return lcl_DEPOSITOS
        End Get
        Set(ByVal Value As Double)
            lcl_DEPOSITOS = Value
        End Set
    End Property
    Property ANTICIPOS() As Double
        Get
            Return lcl_ANTICIPOS
        End Get
        Set(ByVal Value As Double)
            lcl_ANTICIPOS = Value
        End Set
    End Property
    Property CHEQUES() As Double
        Get
            Return lcl_CHEQUES
        End Get
        Set(ByVal Value As Double)
            lcl_CHEQUES = Value
        End Set
    End Property
    Property TARJETAS() As Double
        Get
            Return lcl_TARJETAS
        End Get
        Set(ByVal Value As Double)
            lcl_TARJETAS = Value
        End Set
    End Property
    Property DEBITO() As Double
        Get
            Return lcl_DEBITO
        End Get
        Set(ByVal Value As Double)
            lcl_DEBITO = Value
        End Set
    End Property
    Property CREDITO() As Double
        Get
            Return lcl_CREDITO
        End Get
        Set(ByVal Value As Double)
            lcl_CREDITO = Value
        End Set
    End Property
    Property INEFECTIVO() As Double
        Get
            Return lcl_INEFECTIVO
        End Get
        Set(ByVal Value As Double)
            lcl_INEFECTIVO = Value
        End Set
    End Property
    Property COBRADO() As Double
        Get
            Return lcl_COBRADO
        End Get
        Set(ByVal Value As Double)
            lcl_COBRADO = Value
        End Set
    End Property
    Property AJUSTE() As Double
        Get
            Return lcl_AJUSTE
        End Get
        Set(ByVal Value As Double)
            lcl_AJUSTE = Value
        End Set
    End Property
    Property VUELTO() As Double
        Get
            Return lcl_VUELTO
        End Get
        Set(ByVal Value As Double)
            lcl_VUELTO = Value
        End Set
    End Property
    Property LEYNEG() As Double
        Get
            Return lcl_LEYNEG
        End Get
        Set(ByVal Value As Double)
            lcl_LEYNEG = Value
        End Set
    End Property
    Property LEYPOS() As Double
        Get
            Return lcl_LEYPOS
        End Get
        Set(ByVal Value As Double)
            lcl_LEYPOS = Value
        End Set
    End Property
    Property PAGOS() As Double
        Get
            Return lcl_PAGOS
        End Get
        Set(ByVal Value As Double)
            lcl_PAGOS = Value
        End Set
    End Property
    Property DONACION() As Double
        Get
            Return lcl_DONACION
        End Get
        Set(ByVal Value As Double)
            lcl_DONACION = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 only while RecargaDatosTabla is retrying; otherwise the row count of the last Fill, 0
    ''' after three failures, or the value from CuentaRegistros.
    ''' </summary>
    Public ReadOnly Property CantidadRegistros() As Integer
        Get
            Return lcl_CantidadRegistros
        End Get
    End Property

    Property ConnectionString() As String
        Get
            Return lcl_ConnectionString
        End Get
        Set(ByVal Value As String)
            lcl_ConnectionString = Value

            ' Parsed with the OLE DB builder to read Provider and Data Source into the two fields;
            ' a string that builder cannot parse raises an exception before oCon is updated.
            Dim oBuilder As OleDb.OleDbConnectionStringBuilder = New OleDb.OleDbConnectionStringBuilder(Value)

            lcl_ProveedorDeDatos = oBuilder.Provider
            lcl_DireccionDatos = oBuilder.DataSource

            ' oCon receives the same text, so the string has to be one SqlClient also accepts.
            oCon.ConnectionString = Value

        End Set
    End Property

    Public ReadOnly Property Tabla() As String
        Get
            Return lcl_Tabla
        End Get
    End Property

    Property ProveedorDeDatos() As String
        Get
            Return lcl_ProveedorDeDatos
        End Get
        Set(ByVal Value As String)
            lcl_ProveedorDeDatos = Value

            ' SqlClient takes no Provider key, so the string keeps its own keys, catalog and
            ' credentials included.
            Dim oBuilder As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString)

            ' Rebuilding through the builder rewrites the string in the builder's own normalised
            ' key form before both copies are updated.
            lcl_ConnectionString = oBuilder.ConnectionString

            oCon.ConnectionString = lcl_ConnectionString

        End Set
    End Property

    Property DireccionDatos() As String
        Get
            Return lcl_DireccionDatos

        End Get
        Set(ByVal Value As String)

            lcl_DireccionDatos = Value

            ' Only the server changes; the other keys of the string are kept.
            Dim oBuilder As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString)

            oBuilder.DataSource = lcl_DireccionDatos

            lcl_ConnectionString = oBuilder.ConnectionString

            ' Field and oCon are updated together so later Open and Fill calls use the new server.
            oCon.ConnectionString = lcl_ConnectionString

        End Set
    End Property

    ''' <summary>
    ''' The text is concatenated to the connection string as is, with no separator added, so it must
    ''' carry its own leading separator.
    ''' </summary>
    Property ParametrosConexion() As String
        Get
            Return lcl_ParametrosConexion
        End Get
        Set(ByVal Value As String)
            lcl_ParametrosConexion = Value
        End Set
    End Property

    ''' <summary>
    ''' Searches Datos with a filter expression, returns the match count and loads the first match,
    ''' but Indice, BOF and EOF are not moved, so a following MoveNext steps from the old index.
    ''' </summary>
    Public Function Buscar(ByVal sValorClave As String, ByVal sCampo As String) As Integer

        Dim dRows() As DataRow

        ' The column name is bracketed and the value quoted with single quotes doubled, e.g. a'b
        ' becomes 'a''b'.
        dRows = Datos.Select("[" + sCampo + "] = '" + Replace(sValorClave, "'", "''") + "'")
        Buscar = dRows.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If

    End Function

    Public Function Buscar(ByVal iValorClave As Integer, ByVal sCampo As String) As Integer

        Dim dRows() As DataRow

        ' Integer values are appended unquoted, so the column must be numeric for the comparison
        ' to match.
        dRows = Datos.Select("[" + sCampo + "] = " & iValorClave)
        Buscar = dRows.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If

    End Function

    Public Function Buscar(ByVal lValorClave As Long, ByVal sCampo As String) As Integer

        Dim dRows() As DataRow

        dRows = Datos.Select("[" + sCampo + "] = " & lValorClave)
        Buscar = dRows.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If

    End Function

    Public Function Buscar(ByVal dValorClave As Double, ByVal sCampo As String) As Integer

        Dim dRows() As DataRow

        ' CorrigeDecimal turns the culture's decimal separator into a point, the form a filter
        ' expression expects; e.g. 2,5 becomes 2.5.
        dRows = Datos.Select("[" + sCampo + "] = " & CorrigeDecimal(dValorClave))
        Buscar = dRows.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If

    End Function

    ''' <summary>
    ''' Takes the first column of the last row plus one, 0 when Datos is empty; e.g. a last value of
    ''' 41 gives 42, and the column must convert to Integer.
    ''' </summary>
    Private Function NuevoIndice() As Integer

        Dim iUltimo As Integer = 0

        If Datos.Rows.Count = 0 Then
            iUltimo = 0
        Else
            iUltimo = Datos.Rows(Datos.Rows.Count - 1).Item(0) + 1
        End If

        Return iUltimo

    End Function


    ''' <summary>
    ''' Runs one statement on oCon and returns rows filled or affected; an error is shown in a
    ''' message box and 0 is returned.
    ''' </summary>
    Function EjecutaQry(ByVal StringQry As String) As Integer

        Dim oData As SqlClient.SqlDataAdapter
        Dim nRegistros As Integer = 0
        Dim oParametro As SqlClient.SqlParameter

        ' Pending connection text is appended before Open so this call already uses it.
        If lcl_ParametrosConexion <> "" Then

            lcl_ConnectionString = lcl_ConnectionString + lcl_ParametrosConexion
            lcl_ParametrosConexion = ""

            oCon.ConnectionString = lcl_ConnectionString

        End If


        oCon.Open()

        ' The adapter is built with empty select text only so its SelectCommand can carry the
        ' parameters; insert, update and delete use new commands, so the parameters reach only
        ' select statements.
        oData = New SqlClient.SqlDataAdapter("", oCon)
        For Each oParametro In lcl_Parametros
            oData.SelectCommand.Parameters.Add(oParametro)
        Next oParametro

        ' Only the first six letters decide the branch, lowercased; text with a leading space such
        ' as " select" matches none, runs nothing and returns 0.
        Select Case LCase(Left(StringQry, 6))

            Case "select"
                oData.SelectCommand.CommandText = StringQry
                ' Clearing rows keeps the existing columns; Fill adds the new rows and appends any
                ' columns the query returns that Datos lacks.
                Datos.Rows.Clear()
                Try
                    ' Indice, CantidadRegistros and the totals are not updated here; call
                    ' CuentaRegistros and a Move method afterwards.
                    nRegistros = oData.Fill(Datos)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Case "insert"
                oData.InsertCommand = New System.Data.SqlClient.SqlCommand(StringQry, oCon)
                Try
                    nRegistros = oData.InsertCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Case "update"
                oData.UpdateCommand = New System.Data.SqlClient.SqlCommand(StringQry, oCon)
                Try
                    nRegistros = oData.UpdateCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Case "delete"
                oData.DeleteCommand = New System.Data.SqlClient.SqlCommand(StringQry, oCon)
                Try
                    nRegistros = oData.DeleteCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
        End Select

        ' The parameters are released, so the next call can add them again.
        oData.SelectCommand.Parameters.Clear()
        ' Disposing the adapter and closing oCon run after every branch, including the case where
        ' nothing matched.
        oData.Dispose()
        oCon.Close()

        Return nRegistros

    End Function


#Region "Constructor"


    ''' <summary>
    ''' Builds an OLE DB string from the current DireccionDatos and ProveedorDeDatos fields, which
    ''' is used only if the field taken from sConexion is empty.
    ''' </summary>
    Sub New()

        MyBase.New()

        Dim oBuilder As New OleDb.OleDbConnectionStringBuilder()

        oBuilder.DataSource = lcl_DireccionDatos
        oBuilder.Provider = lcl_ProveedorDeDatos


        If lcl_ConnectionString = "" Then
            lcl_ConnectionString = oBuilder.ConnectionString
        End If

        oCon.ConnectionString = lcl_ConnectionString

    End Sub

#End Region

    ''' <summary>
    ''' Re-runs the aggregate query for Fecha and Sucursal and replaces Datos with the result; the
    ''' totals themselves are loaded only by a later Move, Indice or Buscar call.
    ''' </summary>
    Public Sub RecargaDatosTabla()

        If lcl_ParametrosConexion <> "" Then

            lcl_ConnectionString = lcl_ConnectionString + lcl_ParametrosConexion
            lcl_ParametrosConexion = ""

            oCon.ConnectionString = lcl_ConnectionString

        End If

        ' The outer SELECT has no FROM, so it yields exactly one row; each subquery gives NULL
        ' when nothing matches except the two COALESCE columns, and CargaDatos turns those NULLs
        ' into 0.
        Dim oDa As New SqlClient.SqlDataAdapter( _
           "SELECT (SELECT SUM(VADP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='ATB') AS TRANSFERENCIAS," & _
                    "COALESCE((SELECT SUM(VADONDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='DEP'),0) AS DEPOSITOS," & _
                    "COALESCE((SELECT SUM(VADONDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='ANT'),0) AS ANTICIPOS," & _
                    "(SELECT SUM(VADP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='CHV') AS CHEQUES," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='CHV') AS COBRADOCHEQUES," & _
                    "(SELECT SUM(VAVUDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='CHV') AS VUELTOCHEQUES," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='TJV') AS TARJETAS," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='TJV' AND EMDP='902') AS DEBITO," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='TJV' AND EMDP='901') AS CREDITO," & _
                    "(SELECT SUM(VADP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='EFV') AS INEFECTIVO," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='EFV') AS COBRADO," & _
                    "(SELECT SUM(LEY20956) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC) AS AJUSTE," & _
                    "(SELECT SUM(VAVUDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='EFV') AS VUELTO," & _
                    "(SELECT SUM(LEY20956) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND LEY20956<0) AS LEYNEG," & _
                    "(SELECT SUM(LEY20956) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND LEY20956>0) AS LEYPOS," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='EFC') AS PAGOS," & _
                    "(SELECT SUM(VADONDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC) AS DONACION," & _
                    "(SELECT SUM(VADP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='ncv') AS NOTASC," & _
                    "(SELECT SUM(VAASDP) FROM MAEDPCE WHERE FEEMDP = @FINI AND SUREDP=@SUC AND TIDP='ncv') AS NOTASPAGADAS", oCon)

        ' Fill opens the closed connection itself, so no explicit Open is needed here.
        With oDa.SelectCommand.Parameters
            Dim oParametroFecha As New SqlClient.SqlParameter
            oParametroFecha.ParameterName = "FINI"
            ' Sent as SqlDbType.Date, so only the date part of Fecha takes part in the comparison
            ' with FEEMDP.
            oParametroFecha.SqlDbType = SqlDbType.Date
            oParametroFecha.Value = lcl_Fecha
            .Add(oParametroFecha)

            Dim oParametroSucursal As New SqlClient.SqlParameter
            oParametroSucursal.ParameterName = "SUC"
            oParametroSucursal.SqlDbType = SqlDbType.Char
            oParametroSucursal.Value = lcl_Sucursal
            .Add(oParametroSucursal)
        End With

        ' CommandTimeout is in seconds: 10 * 60 = 600.
        oDa.SelectCommand.CommandTimeout = 10 * 60 '10 Minutos

        ' Clear and Dispose act on the old table before a fresh one is assigned, which also drops
        ' the old schema.
        Datos.Clear()
        Datos.Dispose()
        Datos = New DataTable
        ' -1 keeps the loop running until a Fill succeeds or the failure branch sets 0.
        lcl_CantidadRegistros = -1
        Dim iIntentos As Integer = 0
        ' An exception leaves the count at -1, so the same query is run again after pumping
        ' pending window messages. After three failed attempts the error is shown and Datos stays
        ' empty.
        While lcl_CantidadRegistros = -1
            Try
                lcl_CantidadRegistros = oDa.Fill(Datos)
            Catch ex As Exception
                iIntentos += 1
                If iIntentos = 3 Then
                    MsgBox(ex.Message)
                    lcl_CantidadRegistros = 0
                End If
                Application.DoEvents()
            End Try
        End While

        oDa.Dispose()
        oCon.Close()

        ' Only the index is set; BOF, EOF and the totals keep their previous values until a Move,
        ' Indice or CargaDatos call.
        If Datos.Rows.Count > 0 Then
            lcl_Indice = 0
        Else
            lcl_Indice = -1
        End If

    End Sub

    ''' <summary>
    ''' Brings CantidadRegistros in line with Datos after rows were added by EjecutaQry, so the
    ''' Indice setter accepts the new range.
    ''' </summary>
    Public Sub CuentaRegistros()

        lcl_CantidadRegistros = Datos.Rows.Count

    End Sub

    ''' <summary>
    ''' Replaces every occurrence of the current culture's decimal separator with a point; under a
    ''' comma culture "1,5" becomes "1.5".
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As String) As String

        Dim RetVal As String = ""
        Dim dec As String

        dec = My.Application.Culture.NumberFormat.NumberDecimalSeparator

        If dec <> "." Then
            RetVal = Replace(vOriginal, dec, ".")
        Else
            RetVal = vOriginal
        End If

        Return RetVal

    End Function

    Private Function CorrigeDecimal(ByVal vOriginal As Single) As String

        Dim RetVal As String = ""
        Dim dec As String

        dec = My.Application.Culture.NumberFormat.NumberDecimalSeparator

        If dec <> "." Then
            ' The Single is turned into text with the current culture first, so the separator
            ' being replaced is the one that conversion produced.
            RetVal = vOriginal
            RetVal = Replace(RetVal, dec, ".")
        Else
            RetVal = vOriginal
        End If

        Return RetVal

    End Function

    Private Function CorrigeDecimal(ByVal vOriginal As Double) As String

        Dim RetVal As String = ""
        Dim dec As String

        dec = My.Application.Culture.NumberFormat.NumberDecimalSeparator

        If dec <> "." Then
            ' Used by the Double overload of Buscar; under a comma culture 1234.5 converts to
            ' "1234,5" and returns "1234.5".
            RetVal = vOriginal
            RetVal = Replace(RetVal, dec, ".")
        Else
            RetVal = vOriginal
        End If

        Return RetVal

    End Function

End Class
