' Loads per-date counts and NETO/TOTAL sums of four document types from SQL Server into the
' DataTable Datos and exposes one row at a time through typed properties. RecargaDatosTabla, or
' EjecutaQry for any SELECT, fills Datos using the SqlParameter objects in Parametros and the
' shared connection oCon. CargaDatos then copies one row into the lcl_ fields, and the Move
' methods, Indice and Buscar choose which row that is. lcl_Indice, lcl_CantidadRegistros and the
' BOF/EOF flags form a cursor over Datos that these methods update together. The connection
' properties rewrite lcl_ConnectionString and copy it into oCon, so the stored string and the
' connection stay in step.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports Cierre_Diario_Caja.OleDb
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic.ControlChars

Public Class clsTablaResumen


    ''' <summary>
    ''' Starts as sConexion; each setter here that changes it also assigns the result to
    ''' oCon.ConnectionString.
    ''' </summary>
    Private lcl_ConnectionString As String = sConexion
    Private lcl_Tabla As String = "QUERY"
    Private lcl_DireccionDatos As String = ""
    Private lcl_ParametrosConexion As String
    Private lcl_ProveedorDeDatos As String = ""
    ''' <summary>
    ''' -1 means no current row; RecargaDatosTabla sets it to 0 or -1, and the Move methods keep it
    ''' between 0 and Datos.Rows.Count - 1 once rows exist.
    ''' </summary>
    Private lcl_Indice As Integer = -1
    ''' <summary>
    ''' A snapshot set only by RecargaDatosTabla and CuentaRegistros, so it can differ from Count
    ''' after EjecutaQry or direct edits to Datos; the Indice setter checks against this value, not
    ''' against Count.
    ''' </summary>
    Private lcl_CantidadRegistros As Integer
    ''' <summary>
    ''' BOF and EOF change only in the Move methods; reloading Datos or setting Indice leaves them
    ''' as they were.
    ''' </summary>
    Private lcl_BOF As Boolean
    Private lcl_EOF As Boolean
    ''' <summary>
    ''' Each item is cast to SqlParameter in the For Each loops, so an item of any other type raises
    ''' InvalidCastException when a query runs.
    ''' </summary>
    Private lcl_Parametros As New Collection

    'Definiciones de campos para informes de Cierre diario

    Private lcl_FACTURAS As Integer
    Private lcl_NETOFACTURAS As Double
    Private lcl_TOTALFACTURAS As Double
    Private lcl_BOLETAS As Integer
    Private lcl_NETOBOLETAS As Double
    Private lcl_TOTALBOLETAS As Double
    Private lcl_NOTASCREDITO As Integer
    Private lcl_NETONOTASCREDITO As Double
    Private lcl_TOTALNOTASCREDITO As Double
    Private lcl_NOTASDEBITO As Integer
    Private lcl_NETONOTASDEBITO As Double
    Private lcl_TOTALNOTASDEBITO As Double


    ''' <summary>
    ''' Between fills only the rows are removed; the columns stay, and Fill adds any new ones.
    ''' </summary>
    Public Datos As New DataTable
    Public oCon As New SqlConnection
    ''' <summary>
    ''' A flag only: NuevoRegistro sets it, Cancelar clears it, and no method here reads it to
    ''' decide anything.
    ''' </summary>
    Private lcl_Nuevo As Boolean = False

    Public Property Parametros() As Collection
        Get
            Parametros = lcl_Parametros
        End Get
        Set(ByVal Value As Collection)
            lcl_Parametros = Value
        End Set
    End Property

    Public Property Nuevo() As Boolean
        Get
            Nuevo = lcl_Nuevo
        End Get
        Set(ByVal Value As Boolean)
            lcl_Nuevo = Value
        End Set
        End Property

    ''' <summary>
    ''' Zeroes the fields for entry of a new record; Datos and lcl_Indice are not touched.
    ''' </summary>
    Public Sub NuevoRegistro()
        lcl_Nuevo = True
        LimpiaDatos()
    End Sub

    ''' <summary>
    ''' Reloads the fields from lcl_Indice; when it is -1, CargaDatos exits after clearing, so the
    ''' fields stay at zero.
    ''' </summary>
    Public Sub Cancelar()
        lcl_Nuevo = False
        LimpiaDatos()
        CargaDatos(lcl_Indice)
    End Sub

    ''' <summary>
    ''' Live row count of Datos, unlike CantidadRegistros, which is only updated on request.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Count = Datos.Rows.Count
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
            Indice = lcl_Indice
        End Get
        Set(ByVal Value As Integer)
            ' Only 0 to CantidadRegistros - 1 are accepted.
            If Value >= lcl_CantidadRegistros Or Value < 0 Then Exit Property
            ' Example: with CantidadRegistros 3, setting Indice to 2 loads the last row, while 3
            ' or -1 is ignored and the previously loaded row stays. After EjecutaQry,
            ' CuentaRegistros must run first or every index is rejected.
            lcl_Indice = Value
            CargaDatos(Value)
        End Set
    End Property

    ''' <summary>
    ''' Clearing first makes a missing column or an out-of-range index leave zeros instead of values
    ''' from the previous row. It does not change lcl_Indice; callers set that themselves.
    ''' </summary>
    Public Sub CargaDatos(ByVal vIndice As Integer)

        LimpiaDatos()

        ' An empty table, an index past the end, or -1 stops here, with all fields at zero.
        If Datos.Rows.Count = 0 Or vIndice >= Datos.Rows.Count Or vIndice < 0 Then
            Exit Sub
        End If


        'Si bien, se utiliza un Table Adapter para recuperar las tablas de datos,
        'en el caso de una unica tabla, tenemos que cargar los datos a los campos propios
        'de manera manual, recorriendo cada campo del DataRow

        If Datos.Columns.Contains("FACTURAS") Then lcl_FACTURAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("FACTURAS")), 0, Datos.Rows(vIndice).Item("FACTURAS"))
        ' Each field is read only when its column exists, and DBNull becomes 0; with Option Strict
        ' Off the Object value is converted to the field type. Example: a row with FACTURAS 3 and
        ' a NULL NETOFACTURAS gives FACTURAS 3 and NETOFACTURAS 0.
        If Datos.Columns.Contains("NETOFACTURAS") Then lcl_NETOFACTURAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("NETOFACTURAS")), 0, Datos.Rows(vIndice).Item("NETOFACTURAS"))
        If Datos.Columns.Contains("TOTALFACTURAS") Then lcl_TOTALFACTURAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("TOTALFACTURAS")), 0, Datos.Rows(vIndice).Item("TOTALFACTURAS"))

        If Datos.Columns.Contains("BOLETAS") Then lcl_BOLETAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("BOLETAS")), 0, Datos.Rows(vIndice).Item("BOLETAS"))
        If Datos.Columns.Contains("NETOBOLETAS") Then lcl_NETOBOLETAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("NETOBOLETAS")), 0, Datos.Rows(vIndice).Item("NETOBOLETAS"))
        If Datos.Columns.Contains("TOTALBOLETAS") Then lcl_TOTALBOLETAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("TOTALBOLETAS")), 0, Datos.Rows(vIndice).Item("TOTALBOLETAS"))

        If Datos.Columns.Contains("NOTASCREDITO") Then lcl_NOTASCREDITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOTASCREDITO")), 0, Datos.Rows(vIndice).Item("NOTASCREDITO"))
        If Datos.Columns.Contains("NETONOTASCREDITO") Then lcl_NETONOTASCREDITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NETONOTASCREDITO")), 0, Datos.Rows(vIndice).Item("NETONOTASCREDITO"))
        If Datos.Columns.Contains("TOTALNOTASCREDITO") Then lcl_TOTALNOTASCREDITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("TOTALNOTASCREDITO")), 0, Datos.Rows(vIndice).Item("TOTALNOTASCREDITO"))

        If Datos.Columns.Contains("NOTASDEBITO") Then lcl_NOTASDEBITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOTASDEBITO")), 0, Datos.Rows(vIndice).Item("NOTASDEBITO"))
        If Datos.Columns.Contains("NETONOTASDEBITO") Then lcl_NETONOTASDEBITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NETONOTASDEBITO")), 0, Datos.Rows(vIndice).Item("NETONOTASDEBITO"))
        If Datos.Columns.Contains("TOTALNOTASDEBITO") Then lcl_TOTALNOTASDEBITO = IIf(IsDBNull(Datos.Rows(vIndice).Item("TOTALNOTASDEBITO")), 0, Datos.Rows(vIndice).Item("TOTALNOTASDEBITO"))

    End Sub

  

    ''' <summary>
    ''' At the last row, or with no rows where -1 &gt;= -1, this only sets EOF and stays put.
    ''' Example: with 3 rows, index 2 gives EOF True and stays 2; index 1 moves to 2 and loads it.
    ''' </summary>
    Public Sub MoveNext()
        If lcl_Indice >= (Datos.Rows.Count - 1) Then
            lcl_BOF = False
            lcl_EOF = True
            Exit Sub
        End If

        lcl_BOF = False
        lcl_EOF = False
        lcl_Indice += 1
        CargaDatos(lcl_Indice)

    End Sub

    ''' <summary>
    ''' At index 0 or -1 this only sets BOF; otherwise it steps back one row and loads it.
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
    ''' With no rows both flags are set and lcl_Indice keeps its old value.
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
    ''' RecargaDatosTabla sets the index but loads no fields, so this is the usual next call to load
    ''' the first row.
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

    Private Sub LimpiaDatos()

        lcl_FACTURAS = 0
        lcl_NETOFACTURAS = 0
        lcl_TOTALFACTURAS = 0

        lcl_BOLETAS = 0
        lcl_NETOBOLETAS = 0
        lcl_TOTALBOLETAS = 0

        lcl_NOTASCREDITO = 0
        lcl_NETONOTASCREDITO = 0
        lcl_TOTALNOTASCREDITO = 0

        lcl_NOTASDEBITO = 0
        lcl_NETONOTASDEBITO = 0
        lcl_TOTALNOTASDEBITO = 0


    End Sub
    Public Property FACTURAS() As Integer
        Get
            FACTURAS = lcl_FACTURAS
        End Get
        Set(ByVal Value As Integer)
            lcl_FACTURAS = Value
        End Set
    End Property

    Public Property NETOFACTURAS() As Double
        Get
            NETOFACTURAS = lcl_NETOFACTURAS
        End Get
        Set(ByVal Value As Double)
            lcl_NETOFACTURAS = Value
        End Set
    End Property

    Public Property TOTALFACTURAS() As Double
        Get
            TOTALFACTURAS = lcl_TOTALFACTURAS
        End Get
        Set(ByVal Value As Double)
            lcl_TOTALFACTURAS = Value
        End Set
    End Property

    Public Property BOLETAS() As Integer
        Get
            BOLETAS = lcl_BOLETAS
        End Get
        Set(ByVal Value As Integer)
            lcl_BOLETAS = Value
        End Set
    End Property

    Public Property NETOBOLETAS() As Double
        Get
            NETOBOLETAS = lcl_NETOBOLETAS
        End Get
        Set(ByVal Value As Double)
            lcl_NETOBOLETAS = Value
        End Set
    End Property

    Public Property TOTALBOLETAS() As Double
        Get
            TOTALBOLETAS = lcl_TOTALBOLETAS
        End Get
        Set(ByVal Value As Double)
            lcl_TOTALBOLETAS = Value
        End Set
    End Property

    Public Property NOTASCREDITO() As Integer
        Get
            NOTASCREDITO = lcl_NOTASCREDITO
        End Get
        Set(ByVal Value As Integer)
            lcl_NOTASCREDITO = Value
        End Set
    End Property

    Public Property NETONOTASCREDITO() As Double
        Get
            NETONOTASCREDITO = lcl_NETONOTASCREDITO
        End Get
        Set(ByVal Value As Double)
            lcl_NETONOTASCREDITO = Value
        End Set
    End Property

    Public Property TOTALNOTASCREDITO() As Double
        Get
            TOTALNOTASCREDITO = lcl_TOTALNOTASCREDITO
        End Get
        Set(ByVal Value As Double)
            lcl_TOTALNOTASCREDITO = Value
        End Set
    End Property

    Public Property NOTASDEBITO() As Integer
        Get
            NOTASDEBITO = lcl_NOTASDEBITO
        End Get
        Set(ByVal Value As Integer)
            lcl_NOTASDEBITO = Value
        End Set
    End Property

    Public Property NETONOTASDEBITO() As Double
        Get
            NETONOTASDEBITO = lcl_NETONOTASDEBITO
        End Get
        Set(ByVal Value As Double)
            lcl_NETONOTASDEBITO = Value
        End Set
    End Property
    Public Property TOTALNOTASDEBITO() As Double
        Get
            TOTALNOTASDEBITO = lcl_TOTALNOTASDEBITO
        End Get
        Set(ByVal Value As Double)
            lcl_TOTALNOTASDEBITO = Value
        End Set
    End Property

    Public ReadOnly Property CantidadRegistros() As Integer
        Get
            CantidadRegistros = lcl_CantidadRegistros
        End Get
    End Property

    Public Property ConnectionString() As String
        Get
            ConnectionString = lcl_ConnectionString
        End Get
        Set(ByVal Value As String)
            lcl_ConnectionString = Value
            ' Provider and DataSource are parsed out so that ProveedorDeDatos and DireccionDatos
            ' report the parts of the new string.
            Dim x As New OleDbConnectionStringBuilder(Value)
            lcl_ProveedorDeDatos = x.Provider
            lcl_DireccionDatos = x.DataSource
            oCon.ConnectionString = Value

        End Set
    End Property

    Public ReadOnly Property Tabla() As String
        Get
            Tabla = lcl_Tabla
        End Get
    End Property

    Public Property ProveedorDeDatos() As String
        Get
            ProveedorDeDatos = lcl_ProveedorDeDatos
        End Get
        Set(ByVal Value As String)
            lcl_ProveedorDeDatos = Value
            ' SqlClient takes no Provider key, so the string keeps its own keys, catalog and
            ' credentials included.
            Dim x As New SqlConnectionStringBuilder(lcl_ConnectionString)
            ' Rebuilding through the builder rewrites the keys in its own form; a string that
            ' still holds a Provider key is refused by SqlConnectionStringBuilder with an
            ' ArgumentException.
            lcl_ConnectionString = x.ConnectionString
            oCon.ConnectionString = lcl_ConnectionString
        End Set
    End Property

    Public Property DireccionDatos() As String
        Get
            DireccionDatos = lcl_DireccionDatos
        End Get
        Set(ByVal Value As String)
            lcl_DireccionDatos = Value
            ' Only the server changes; the other keys of the string are kept.
            Dim x As New SqlConnectionStringBuilder(lcl_ConnectionString)
            x.DataSource = lcl_DireccionDatos
            lcl_ConnectionString = x.ConnectionString
            oCon.ConnectionString = lcl_ConnectionString
        End Set
    End Property

    ''' <summary>
    ''' The text is concatenated as is to the connection string at the next EjecutaQry or
    ''' RecargaDatosTabla and then emptied, so it applies once; the caller supplies any leading
    ''' semicolon.
    ''' </summary>
    Public Property ParametrosConexion() As String
        Get
            ParametrosConexion = lcl_ParametrosConexion
        End Get
        Set(ByVal vParametros As String)
            lcl_ParametrosConexion = vParametros
        End Set
    End Property

    ''' <summary>
    ''' Returns the number of matching rows and loads the fields of the first match. The field name
    ''' is bracketed and single quotes are doubled, e.g. Buscar("O'Brien", "NOMBRE") filters on
    ''' [NOMBRE] = 'O''Brien'. lcl_Indice is not moved, so the Move methods continue from the
    ''' earlier position.
    ''' </summary>
    Public Function Buscar(ByVal sValorClave As String, ByVal sCampo As String) As Integer
        'esta es la funcion que sigue el metodo de construir el query ficticio

        Dim BuscarRows() As DataRow = Datos.Select("[" & sCampo & "] = '" & Replace(sValorClave, "'", "''") & "'")
        Dim Resultado As Integer = BuscarRows.Count

        If Resultado > 0 Then
            CargaDatos(Datos.Rows.IndexOf(BuscarRows(0)))
        End If
        Return Resultado

    End Function

    ''' <summary>
    ''' The number goes into the filter without quotes, so this fits numeric columns; integers have
    ''' no decimal separator to adjust.
    ''' </summary>
    Public Function Buscar(ByVal iValorClave As Integer, ByVal sCampo As String) As Integer
        'Esta Funcion hace lo mismo que la anterior, pero sin encapsular el la cadena con comillas

        Dim BuscarRows() As DataRow = Datos.Select("[" & sCampo & "] = " & iValorClave)
        Dim Resultado As Integer = BuscarRows.Count

        If Resultado > 0 Then
            CargaDatos(Datos.Rows.IndexOf(BuscarRows(0)))
        End If
        Return Resultado

    End Function

    Public Function Buscar(ByVal lValorClave As Long, ByVal sCampo As String) As Integer
        'Esta Funcion hace lo mismo que la anterior, pero sin encapsular el la cadena con comillas

        Dim BuscarRows() As DataRow = Datos.Select("[" & sCampo & "] = " & lValorClave)
        Dim Resultado As Integer = BuscarRows.Count

        If Resultado > 0 Then
            CargaDatos(Datos.Rows.IndexOf(BuscarRows(0)))
        End If
        Return Resultado

    End Function

    ''' <summary>
    ''' CorrigeDecimal turns the culture's separator into a period, because DataTable.Select reads
    ''' numeric literals with a period. Example: 12.5 formatted as "12,5" becomes "12.5".
    ''' </summary>
    Public Function Buscar(ByVal dValorClave As Double, ByVal sCampo As String) As Integer
        'Esta Funcion hace lo mismo que la anterior, pero sin encapsular el la cadena con comillas

        Dim BuscarRows() As DataRow = Datos.Select("[" & sCampo & "] = " & CorrigeDecimal(dValorClave))
        Dim Resultado As Integer = BuscarRows.Count

        If Resultado > 0 Then
            CargaDatos(Datos.Rows.IndexOf(BuscarRows(0)))
        End If
        Return Resultado

    End Function

    ''' <summary>
    ''' Takes the first column of the last row plus one, or 0 on an empty table. Example: a last
    ''' value of 41 gives 42. A first column that cannot convert to a number raises an exception.
    ''' </summary>
    Private Function NuevoIndice() As Integer
        Dim UltimoIndice As Integer = 0
        If Datos.Rows.Count = 0 Then
            UltimoIndice = 0
        Else
            UltimoIndice = CInt(Datos.Rows(Datos.Rows.Count - 1).Item(0) + 1)
        End If
        Return UltimoIndice
    End Function


    ''' <summary>
    ''' The statement kind comes from its first six characters in lower case, so "SELECT ..." runs
    ''' as a select. Text with leading spaces or any other opening runs nothing and returns 0,
    ''' though the connection is still opened and closed. It returns the rows filled or affected; on
    ''' an error the message is shown and 0 is returned.
    ''' </summary>
    Public Function EjecutaQry(ByVal StringQry As String) As Integer


        Dim Registros As Integer = 0
        EjecutaQry = 0

        ' The extra connection text is added once and then cleared, so later calls do not append
        ' it again.
        If lcl_ParametrosConexion <> "" Then
            lcl_ConnectionString = lcl_ConnectionString & lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If

        oCon.Open()

        Dim Da As New SqlDataAdapter("", oCon)

        ' The parameters go only on SelectCommand; the insert, update and delete commands are
        ' built separately and carry none of them.
        For Each Parametro As SqlParameter In lcl_Parametros
            Da.SelectCommand.Parameters.Add(Parametro)
        Next

        Select Case LCase(Left(StringQry, 6))

                Case "select"
                    Da.SelectCommand.CommandText = StringQry
                    ' Old rows are removed so the result replaces them. Neither lcl_Indice nor
                    ' CantidadRegistros changes, so CuentaRegistros and MoveFirst or CargaDatos
                    ' must follow before the fields match the new rows.
                    Datos.Rows.Clear()

                    Try
                        Registros = Da.Fill(Datos)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                    EjecutaQry = Registros
                Case "insert"
                    Da.InsertCommand = New SqlCommand(StringQry, oCon)
                    Try
                        Registros = Da.InsertCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                    EjecutaQry = Registros
                Case "update"
                    Da.UpdateCommand = New SqlCommand(StringQry, oCon)
                    Try
                        Registros = Da.UpdateCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox((ex.Message))
                    End Try
                    EjecutaQry = Registros
                Case "delete"
                    Da.DeleteCommand = New SqlCommand(StringQry, oCon)
                    Try
                        Registros = Da.DeleteCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                    EjecutaQry = Registros

            End Select
            ' The parameters are released, so the next call can add them again. Disposing the
            ' adapter does not close the connection, so it is closed separately.
            Da.SelectCommand.Parameters.Clear()
            Da.Dispose()

        oCon.Close()

    End Function


    ''' <summary>
    ''' The field initializers have already run, so lcl_ConnectionString holds sConexion here. Only
    ''' when that is empty is a string built from lcl_DireccionDatos and lcl_ProveedorDeDatos, which
    ''' are both still empty.
    ''' </summary>
    Sub New()
        Dim x As New OleDbConnectionStringBuilder
        x.DataSource = lcl_DireccionDatos
        x.Provider = lcl_ProveedorDeDatos

        If lcl_ConnectionString = "" Then lcl_ConnectionString = x.ConnectionString
        oCon.ConnectionString = lcl_ConnectionString
    End Sub

    Sub RecargaDatosTabla()

        If lcl_ParametrosConexion <> "" Then
            lcl_ConnectionString = lcl_ConnectionString & lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If

        ' Returns a single row whose columns are scalar subqueries over MAEEDO for the date @FECHA,
        ' given in Parametros, and SUDO 'CH', one group per TIDO: FCV, BLV, NCV and FDV. COUNT
        ' gives 0 when a date has no documents, but SUM gives NULL, except in the two FDV sums
        ' wrapped in COALESCE. CargaDatos turns the remaining NULLs into 0.
        Dim Da As New SqlDataAdapter("SELECT FACTURAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.FEEMDO =@FECHA AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NETOFACTURAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "TOTALFACTURAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='FCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "BOLETAS=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NETOBOLETAS=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "TOTALBOLETAS=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='BLV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NOTASCREDITO=(SELECT COUNT(MAEEDO.TIDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NETONOTASCREDITO=(SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "TOTALNOTASCREDITO=(SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='NCV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NOTASDEBITO=(SELECT COUNT(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = 'CH'), " & _
                                     "NETONOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VANEDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = 'CH'),0), " & _
                                     "TOTALNOTASDEBITO=COALESCE( (SELECT SUM(MAEEDO.VABRDO) FROM MAEEDO WHERE MAEEDO.FEEMDO=@FECHA AND MAEEDO.TIDO='FDV' AND MAEEDO.SUDO = 'CH'),0) " _
                                    , oCon)

        For Each Parametro As SqlParameter In lcl_Parametros
            Da.SelectCommand.Parameters.Add(Parametro)
        Next

        ' Clear removes only rows; columns from an earlier EjecutaQry stay in the table next to
        ' these twelve.
        Datos.Clear()

        ' Fill opens oCon itself when it is closed, which is why no Open call comes first.
        lcl_CantidadRegistros = Da.Fill(Datos)
        ' A SqlParameter can belong to only one command's collection at a time, so removing them
        ' here lets the same Parametros be added again by the next RecargaDatosTabla or
        ' EjecutaQry.
        Da.SelectCommand.Parameters.Clear()
        Da.Dispose()
        oCon.Close()

        If Datos.Rows.Count > 0 Then
            lcl_Indice = 0
        Else
            lcl_Indice = -1
        End If
      
    End Sub

    ''' <summary>
    ''' Brings the snapshot used by the Indice setter back in line with Datos after EjecutaQry or
    ''' direct edits.
    ''' </summary>
    Sub CuentaRegistros()
        lcl_CantidadRegistros = Datos.Rows.Count
    End Sub

    ''' <summary>
    ''' Replaces the culture's decimal separator in a text that is already formatted, leaving it
    ''' unchanged when the separator is already a period.
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As String) As String
        Dim sGuardaDecimal As String
        Dim sSalida As String = ""
        sGuardaDecimal = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If sGuardaDecimal <> "." Then
            sSalida = Replace(vOriginal, sGuardaDecimal, ".")
        Else
            sSalida = vOriginal
        End If

        Return sSalida
    End Function

    Private Function CorrigeDecimal(ByVal vOriginal As Single) As String
        Dim sGuardaDecimal As String
        Dim sSalida As String = ""
        sGuardaDecimal = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If sGuardaDecimal <> "." Then
            sSalida = vOriginal
            sSalida = Replace(sSalida, sGuardaDecimal, ".")
        Else
            sSalida = vOriginal
        End If

        Return sSalida
    End Function

    ''' <summary>
    ''' The implicit conversion to String formats with the current culture. Example: 12.5 under a
    ''' culture using a comma gives "12,5", and the replacement returns "12.5".
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As Double) As String
        Dim sGuardaDecimal As String
        Dim sSalida As String = ""
        sGuardaDecimal = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If sGuardaDecimal <> "." Then
            sSalida = vOriginal
            sSalida = Replace(sSalida, sGuardaDecimal, ".")
        Else
            sSalida = vOriginal
        End If

        Return sSalida
    End Function



End Class
