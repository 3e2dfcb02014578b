''' <summary>
''' Holds the result of one query as an in-memory table and walks it like a cursor, copying the
''' current row's columns into fields that the public properties expose. RecargaDatosTabla fills
''' Datos with electronic sales documents of the listed TIDO codes that have no matching FMAEDTE
''' row, joined to the entity name. MoveFirst, MoveNext, MovePrevious, MoveLast, Indice and Buscar
''' each choose a row and then call CargaDatos, which first clears every field through LimpiaDatos.
''' Guardar and Eliminar send the field values to the QUERY table by IDMAEEDO and then mirror the
''' result in Datos. EjecutaQry runs free SQL on the shared connection oCon, whose string can be
''' reshaped through ConnectionString, ProveedorDeDatos, DireccionDatos and ParametrosConexion.
''' </summary>
Public Class clsTablaQUERYSINFIRMAR
    Private lcl_ConnectionString As String = "uid=USUARIO;pwd=CONTRASEÑA;database=BASEDATOS;language=Español;address=servidor.example,8058;"
    Private lcl_Tabla As String = "QUERY"
    Private lcl_DireccionDatos As String = ""
    Private lcl_ProveedorDeDatos As String = ""
    ''' <summary>
    ''' Position of the current row in Datos; -1 means no row is current.
    ''' </summary>
    Private lcl_Indice As Integer = -1
    ''' <summary>
    ''' Snapshot of the row count. Only RecargaDatosTabla and CuentaRegistros set it, and the Indice
    ''' setter checks its bounds against it.
    ''' </summary>
    Private lcl_CantidadRegistros As Integer
    Private lcl_BOF As Boolean
    Private lcl_EOF As Boolean
    ''' <summary>
    ''' Its items are cast to SqlClient.SqlParameter in EjecutaQry, so any other item type fails
    ''' there with a cast error.
    ''' </summary>
    Private lcl_Parametros As New Collection
    Private lcl_CampoClave As String = "IDMAEEDO"

    ''' <summary>
    ''' Shared by every method; navigation, Buscar, Guardar and Eliminar all work on the rows it
    ''' holds.
    ''' </summary>
    Public Datos As New DataTable
    ''' <summary>
    ''' Shared connection that each database method opens and closes itself. The setters that
    ''' rewrite its string should run while it is closed, since a SqlConnection rejects a new string
    ''' while open.
    ''' </summary>
    Public oCon As New SqlClient.SqlConnection

    ''' <summary>
    ''' Set by NuevoRegistro and Cancelar and exposed through Nuevo; Guardar does not read it.
    ''' </summary>
    Private lcl_Nuevo As Boolean = False

    Public Property Parametros() As Collection
        Get
            Return (lcl_Parametros)
        End Get
        Set(ByVal value As Collection)
            lcl_Parametros = value
        End Set
    End Property

    Public Property Nuevo() As Boolean
        Get
            Return (lcl_Nuevo)
        End Get
        Set(ByVal value As Boolean)
            lcl_Nuevo = value
        End Set
    End Property

    ''' <summary>
    ''' The fields are emptied but lcl_Indice keeps pointing at the previous row, which Cancelar
    ''' reloads.
    ''' </summary>
    Public Sub NuevoRegistro()
        lcl_Nuevo = True
        LimpiaDatos()
    End Sub

    ''' <summary>
    ''' The fields are reloaded from the current row, so the properties hold that row's values
    ''' again.
    ''' </summary>
    Public Sub Cancelar()
        lcl_Nuevo = False
        LimpiaDatos()
        CargaDatos(lcl_Indice)
    End Sub

    ''' <summary>
    ''' Counts the live rows in Datos, unlike CantidadRegistros, which holds the count from the last
    ''' refresh.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return (Datos.Rows.Count)
        End Get
    End Property



    Public ReadOnly Property BOF() As Boolean
        Get
            Return (lcl_BOF)
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return (lcl_EOF)
        End Get
    End Property


    Public Property Indice() As Integer
        Get
            Return (lcl_Indice)
        End Get
        Set(ByVal value As Integer)
            ' Only 0 to CantidadRegistros - 1 are accepted.
            If value >= lcl_CantidadRegistros Or value < 0 Then
                Exit Property
            End If


            ' Moving here loads the row but leaves BOF and EOF at their previous values.
            lcl_Indice = value
            CargaDatos(value)
        End Set
    End Property

    ''' <summary>
    ''' Copies one row of Datos into the fields. lcl_Indice is left unchanged, so the Buscar
    ''' overloads can load a row without moving the cursor.
    ''' </summary>
    Public Sub CargaDatos(ByVal vIndice As Integer)

        LimpiaDatos()
        ' An empty table or an index outside 0 to Rows.Count - 1 leaves every field cleared.
        If Datos.Rows.Count = 0 Or vIndice < 0 Or vIndice >= Datos.Rows.Count Then Exit Sub
        ' A column missing from Datos leaves its field at the cleared value; a DBNull IDMAEEDO
        ' becomes 0 and DBNull text becomes "", while other values are converted to the field's
        ' type on assignment.
        If Datos.Columns.Contains("IDMAEEDO") Then lcl_IDMAEEDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("IDMAEEDO")), 0, Datos.Rows(vIndice).Item("IDMAEEDO"))
        If Datos.Columns.Contains("TIDO") Then lcl_TIDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("TIDO")), "", Datos.Rows(vIndice).Item("TIDO"))
        If Datos.Columns.Contains("NUDO") Then lcl_NUDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUDO")), "", Datos.Rows(vIndice).Item("NUDO"))
        If Datos.Columns.Contains("ENDO") Then lcl_ENDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("ENDO")), "", Datos.Rows(vIndice).Item("ENDO"))
        If Datos.Columns.Contains("EMISION") Then lcl_EMISION = IIf(IsDBNull(Datos.Rows(vIndice).Item("EMISION")), "", Datos.Rows(vIndice).Item("EMISION"))
        If Datos.Columns.Contains("ULTVENCIMIENTO") Then lcl_ULTVENCIMIENTO = IIf(IsDBNull(Datos.Rows(vIndice).Item("ULTVENCIMIENTO")), "", Datos.Rows(vIndice).Item("ULTVENCIMIENTO"))
        If Datos.Columns.Contains("KOFUDO") Then lcl_KOFUDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOFUDO")), "", Datos.Rows(vIndice).Item("KOFUDO"))
        If Datos.Columns.Contains("SUDO") Then lcl_SUDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("SUDO")), "", Datos.Rows(vIndice).Item("SUDO"))
        If Datos.Columns.Contains("ESDO") Then lcl_ESDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("ESDO")), "", Datos.Rows(vIndice).Item("ESDO"))
        If Datos.Columns.Contains("EMPRESA") Then lcl_EMPRESA = IIf(IsDBNull(Datos.Rows(vIndice).Item("EMPRESA")), "", Datos.Rows(vIndice).Item("EMPRESA"))
        If Datos.Columns.Contains("NOKOEN") Then lcl_NOKOEN = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOKOEN")), "", Datos.Rows(vIndice).Item("NOKOEN"))
        If Datos.Columns.Contains("Column1") Then lcl_Column1 = IIf(IsDBNull(Datos.Rows(vIndice).Item("Column1")), "", Datos.Rows(vIndice).Item("Column1"))
        If Datos.Columns.Contains("Column2") Then lcl_Column2 = IIf(IsDBNull(Datos.Rows(vIndice).Item("Column2")), "", Datos.Rows(vIndice).Item("Column2"))
        If Datos.Columns.Contains("Column3") Then lcl_Column3 = IIf(IsDBNull(Datos.Rows(vIndice).Item("Column3")), "", Datos.Rows(vIndice).Item("Column3"))

    End Sub

    ''' <summary>
    ''' With 3 rows and lcl_Indice at 2, EOF turns True and the index stays at 2. From -1 with rows
    ''' present, the index moves to 0 and that row is loaded.
    ''' </summary>
    Public Sub MoveNext()
        If lcl_Indice >= Datos.Rows.Count - 1 Then
            lcl_BOF = False
            lcl_EOF = True
            Exit Sub
        End If
        lcl_BOF = False
        lcl_EOF = False
        lcl_Indice = lcl_Indice + 1
        CargaDatos(lcl_Indice)
    End Sub
    ''' <summary>
    ''' At index 0, or at -1, BOF turns True and nothing is loaded; otherwise the index drops by one
    ''' and that row is loaded.
    ''' </summary>
    Public Sub MovePrevious()
        If lcl_Indice <= 0 Then
            lcl_BOF = True
            lcl_EOF = False

            Exit Sub
        End If
        lcl_EOF = False
        lcl_BOF = False
        lcl_Indice = lcl_Indice - 1
        CargaDatos(lcl_Indice)
    End Sub
    ''' <summary>
    ''' An empty table sets both BOF and EOF and leaves lcl_Indice unchanged.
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
    ''' Resets every field to 0 or "", so columns missing from a row never keep values from the
    ''' previous row.
    ''' </summary>
    Private Sub LimpiaDatos()
        lcl_IDMAEEDO = 0
        lcl_TIDO = ""
        lcl_NUDO = ""
        lcl_ENDO = ""
        lcl_EMISION = ""
        lcl_ULTVENCIMIENTO = ""
        lcl_KOFUDO = ""
        lcl_SUDO = ""
        lcl_ESDO = ""
        lcl_EMPRESA = ""
        lcl_NOKOEN = ""
        lcl_Column1 = ""
        lcl_Column2 = ""
        lcl_Column3 = ""
    End Sub

    ''' <summary>
    ''' One field per column read by CargaDatos; these are what Guardar writes to the database and
    ''' copies back into Datos.
    ''' </summary>
    Private lcl_IDMAEEDO As Integer
    Private lcl_TIDO As String
    Private lcl_NUDO As String
    Private lcl_ENDO As String
    Private lcl_EMISION As String
    Private lcl_ULTVENCIMIENTO As String
    Private lcl_KOFUDO As String
    Private lcl_SUDO As String
    Private lcl_ESDO As String
    Private lcl_EMPRESA As String
    Private lcl_NOKOEN As String
    Private lcl_Column1 As String
    Private lcl_Column2 As String
    Private lcl_Column3 As String

    ''' <summary>
    ''' Setting any of these properties only changes the field. Datos and the database change only
    ''' when Guardar or Eliminar runs.
    ''' </summary>
    Public Property IDMAEEDO() As Integer
        Get
            Return (lcl_IDMAEEDO)
        End Get
        Set(ByVal value As Integer)
            lcl_IDMAEEDO = value
        End Set
    End Property
    Public Property TIDO() As String
        Get
            Return (lcl_TIDO)
        End Get
        Set(ByVal value As String)
            lcl_TIDO = value
        End Set
    End Property
    Public Property NUDO() As String
        Get
            Return (lcl_NUDO)
        End Get
        Set(ByVal value As String)
            lcl_NUDO = value
        End Set
    End Property
    Public Property ENDO() As String
        Get
            Return (lcl_ENDO)
        End Get
        Set(ByVal value As String)
            lcl_ENDO = value
        End Set
    End Property
    Public Property EMISION() As String
        Get
            Return (lcl_EMISION)
        End Get
        Set(ByVal value As String)
            lcl_EMISION = value
        End Set
    End Property
    Public Property ULTVENCIMIENTO() As String
        Get
            Return (lcl_ULTVENCIMIENTO)
        End Get
        Set(ByVal value As String)
            lcl_ULTVENCIMIENTO = value
        End Set
    End Property
    Public Property KOFUDO() As String
        Get
            Return (lcl_KOFUDO)
        End Get
        Set(ByVal value As String)
            lcl_KOFUDO = value
        End Set
    End Property
    Public Property SUDO() As String
        Get
            Return (lcl_SUDO)
        End Get
        Set(ByVal value As String)
            lcl_SUDO = value
        End Set
    End Property
    Public Property ESDO() As String
        Get
            Return (lcl_ESDO)
        End Get
        Set(ByVal value As String)
            lcl_ESDO = value
        End Set
    End Property
    Public Property EMPRESA() As String
        Get
            Return (lcl_EMPRESA)
        End Get
        Set(ByVal value As String)
            lcl_EMPRESA = value
        End Set
    End Property
    Public Property NOKOEN() As String
        Get
            Return (lcl_NOKOEN)
        End Get
        Set(ByVal value As String)
            lcl_NOKOEN = value
        End Set
    End Property
    Public Property Column1() As String
        Get
            Return (lcl_Column1)
        End Get
        Set(ByVal value As String)
            lcl_Column1 = value
        End Set
    End Property
    Public Property Column2() As String
        Get
            Return (lcl_Column2)
        End Get
        Set(ByVal value As String)
            lcl_Column2 = value
        End Set
    End Property

    Public Property Column3() As String
        Get
            Return (lcl_Column3)
        End Get
        Set(ByVal value As String)
            lcl_Column3 = value
        End Set
    End Property

    Public ReadOnly Property CantidadRegistros() As Integer
        Get
            Return (lcl_CantidadRegistros)
        End Get
    End Property

    ''' <summary>
    ''' Extra text that EjecutaQry and RecargaDatosTabla append once to the connection string before
    ''' connecting, and then clear.
    ''' </summary>
    Private lcl_ParametrosConexion As String

    Public Property ConnectionString() As String
        Get
            Return (lcl_ConnectionString)
        End Get
        Set(ByVal value As String)
            lcl_ConnectionString = value

            ' The provider and data source are read through the OleDb builder's keys and come out
            ' empty when the string lacks those keys. A malformed string throws here, after
            ' lcl_ConnectionString has already been replaced but before oCon receives it.
            Dim csb As New OleDb.OleDbConnectionStringBuilder(value)

            lcl_ProveedorDeDatos = csb.Provider


            lcl_DireccionDatos = csb.DataSource

            oCon.ConnectionString = value
        End Set
    End Property

    Public ReadOnly Property Tabla() As String
        Get
            Return (lcl_Tabla)
        End Get
    End Property

    Public Property ProveedorDeDatos() As String
        Get
            Return (lcl_ProveedorDeDatos)
        End Get
        Set(ByVal value As String)
            lcl_ProveedorDeDatos = value

            ' SqlClient takes no Provider key, so the provider value is stored but not written
            ' into the string, which keeps its own keys, catalog and credentials included.
            Dim csb As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString)

            ' The string is rebuilt by the SqlClient builder, so its keys come back under that
            ' builder's own names.
            lcl_ConnectionString = csb.ConnectionString

            oCon.ConnectionString = lcl_ConnectionString

        End Set
    End Property


    Public Property DireccionDatos() As String
        Get
            Return (lcl_DireccionDatos)
        End Get
        Set(ByVal value As String)
            lcl_DireccionDatos = value

            ' Only the server changes; the other keys of the string are kept.
            Dim csb As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString)

            ' The SqlClient builder writes the server under its own data source key.
            csb.DataSource = lcl_DireccionDatos

            lcl_ConnectionString = csb.ConnectionString

            oCon.ConnectionString = lcl_ConnectionString

        End Set
    End Property

    Public Property ParametrosConexion() As String
        Get
            Return lcl_ParametrosConexion
        End Get
        Set(ByVal value As String)
            lcl_ParametrosConexion = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the number of rows whose IDMAEEDO matches and loads the first one into the fields
    ''' without changing lcl_Indice. Quotes are doubled, so O'Hara becomes the literal 'O''Hara'.
    ''' </summary>
    Public Function Buscar(ByVal sValorClave As String) As Integer
        Dim dRows = Datos.Select("IDMAEEDO = '" & Replace(sValorClave, "'", "''") & "'")

        Buscar = dRows.Count

        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If


    End Function

    Public Function Buscar(ByVal sValorClave As String, ByVal sCampo As String) As Integer
        ' The column name is placed between brackets and the value is compared as a quoted text
        ' literal.
        Dim dRows = Datos.Select("[" & sCampo & "] = '" & Replace(sValorClave, "'", "''") & "'")

        Buscar = dRows.Count

        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If


    End Function

    Public Function Buscar(ByVal iValorClave As Integer, ByVal sCampo As String) As Integer

        ' The integer is joined to the filter unquoted, so the comparison is numeric.
        Dim dRows = Datos.Select("[" & sCampo & "] = " & iValorClave)

        Buscar = dRows.Count

        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If


    End Function
    Public Function Buscar(ByVal lValorClave As Long, ByVal sCampo As String) As Integer

        Dim dRows = Datos.Select("[" & sCampo & "] = " & lValorClave)

        Buscar = dRows.Count

        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If


    End Function
    Public Function Buscar(ByVal dValorClave As Double, ByVal sCampo As String) As Integer

        ' In a culture with a comma separator, 2,5 becomes the literal 2.5, which the DataTable
        ' expression parser reads as a number.
        Dim dRows = Datos.Select("[" & sCampo & "] = " & CorrigeDecimal(dValorClave))

        Buscar = dRows.Count

        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(dRows(0)))
        End If


    End Function
    ''' <summary>
    ''' Returns 0 for an empty table, otherwise the first column of the last row plus one; a last
    ''' row holding 41 gives 42.
    ''' </summary>
    Private Function NuevoIndice() As Integer

        Dim iValor As Integer = 0

        If Datos.Rows.Count = 0 Then
            iValor = 0
        Else
            iValor = Datos.Rows(Datos.Rows.Count - 1).Item(0) + 1
        End If

        Return (iValor)
    End Function
    ''' <summary>
    ''' Sends only an UPDATE for the current IDMAEEDO and returns the number of rows it changed. A
    ''' key that is not yet in QUERY returns 0, and nothing is inserted.
    ''' </summary>
    Public Function Guardar() As Integer
        ' Opening happens outside the Try, so a failed connection throws to the caller.
        oCon.Open()

        Dim oUpdDta As New SqlClient.SqlDataAdapter("", oCon)

        ' The adapter only holds the command, which runs directly. IDMAEEDO appears in both SET
        ' and WHERE, so the key itself cannot be changed by this update.
        oUpdDta.UpdateCommand = New SqlClient.SqlCommand("UPDATE QUERY " &
                                                      "SET QUERY.IDMAEEDO = @IDMAEEDO, " &
                                                      "QUERY.TIDO = @TIDO, " &
                                                      "QUERY.NUDO = @NUDO, " &
                                                      "QUERY.ENDO = @ENDO, " &
                                                      "QUERY.EMISION = @EMISION, " &
                                                      "QUERY.ULTVENCIMIENTO = @ULTVENCIMIENTO, " &
                                                      "QUERY.KOFUDO = @KOFUDO, " &
                                                      "QUERY.SUDO = @SUDO, " &
                                                      "QUERY.ESDO = @ESDO, " &
                                                      "QUERY.EMPRESA = @EMPRESA, " &
                                                      "QUERY.NOKOEN = @NOKOEN, " &
                                                      "QUERY.Column1 = @Column1, " &
                                                      "QUERY.Column2 = @Column2, " &
                                                      "QUERY.Column3 = @Column3 " &
                                                      "WHERE QUERY.IDMAEEDO = @IDMAEEDO" _
                                                      , oCon)
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@IDMAEEDO", lcl_IDMAEEDO)
        ' If(x, "") sends an empty string in place of a property that was set to Nothing.
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@TIDO", If(lcl_TIDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@NUDO", If(lcl_NUDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@ENDO", If(lcl_ENDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@EMISION", If(lcl_EMISION, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@ULTVENCIMIENTO", If(lcl_ULTVENCIMIENTO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@KOFUDO", If(lcl_KOFUDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@SUDO", If(lcl_SUDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@ESDO", If(lcl_ESDO, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@EMPRESA", If(lcl_EMPRESA, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@NOKOEN", If(lcl_NOKOEN, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@Column1", If(lcl_Column1, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@Column2", If(lcl_Column2, ""))
        oUpdDta.UpdateCommand.Parameters.AddWithValue("@Column3", If(lcl_Column3, ""))

        Dim reg As Integer

        ' A database error is shown in a message box and reported as 0 rows. The connection is
        ' closed after the Try in both cases.
        Try
            reg = oUpdDta.UpdateCommand.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message)
            reg = 0
        End Try


        oUpdDta.Dispose()
        oCon.Close()
        ' Datos is left as it is when no row was updated.
        If reg = 0 Then Return reg

        ' Datos must hold a row with this IDMAEEDO and every column listed below, or dRows(0) and
        ' Item fail.
        Dim dRows() As DataRow
        ' The integer key is matched as a quoted literal, which the DataTable expression converts
        ' to the column's type.
        dRows = Datos.Select("IDMAEEDO = '" & lcl_IDMAEEDO & "'")
        dRows(0).BeginEdit()
        dRows(0).Item("IDMAEEDO") = lcl_IDMAEEDO
        dRows(0).Item("TIDO") = lcl_TIDO
        dRows(0).Item("NUDO") = lcl_NUDO
        dRows(0).Item("ENDO") = lcl_ENDO
        dRows(0).Item("EMISION") = lcl_EMISION
        dRows(0).Item("ULTVENCIMIENTO") = lcl_ULTVENCIMIENTO
        dRows(0).Item("KOFUDO") = lcl_KOFUDO
        dRows(0).Item("SUDO") = lcl_SUDO
        dRows(0).Item("ESDO") = lcl_ESDO
        dRows(0).Item("EMPRESA") = lcl_EMPRESA
        dRows(0).Item("NOKOEN") = lcl_NOKOEN
        dRows(0).Item("Column1") = lcl_Column1
        dRows(0).Item("Column2") = lcl_Column2
        dRows(0).Item("Column3") = lcl_Column3
        dRows(0).EndEdit()
        ' AcceptChanges marks the row as unchanged, so Datos matches what was written.
        dRows(0).AcceptChanges()

        Return reg
    End Function
    ''' <summary>
    ''' Deletes by the current IDMAEEDO and returns the number of rows removed, or 0 after an error
    ''' shown in a message box.
    ''' </summary>
    Public Function Eliminar() As Integer
        oCon.Open()

        Dim oDelDta As New SqlClient.SqlDataAdapter("", oCon)

        ' The key is an Integer, so its text holds only digits and an optional sign.
        oDelDta.DeleteCommand = New SqlClient.SqlCommand("DELETE FROM QUERY " &
                                                      "WHERE IDMAEEDO = " & lcl_IDMAEEDO.ToString() & "" _
                                                      , oCon)

        Dim reg As Integer

        Try
            reg = oDelDta.DeleteCommand.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
            reg = 0
        End Try

        Dim drBorrado() As DataRow

        drBorrado = Datos.Select("IDMAEEDO = '" & lcl_IDMAEEDO & "'")

        ' Only a row that the DELETE removed leaves Datos. Remove detaches it at once, so later
        ' rows shift down by one. lcl_Indice and the field values are left as they were and still
        ' hold the removed document's position and data.
        If reg > 0 And drBorrado.Length > 0 Then Datos.Rows.Remove(drBorrado(0))

        oDelDta.Dispose()
        oCon.Close()


        Return reg

    End Function
    ''' <summary>
    ''' Runs one statement and returns the rows read for a select, or the rows affected otherwise.
    ''' It returns 0 when the statement fails or its type is not recognized.
    ''' </summary>
    Public Function EjecutaQry(ByVal StringQry As String) As Integer
        Dim reg As Integer

        reg = 0

        ' The extra text is joined with no separator and then cleared, so it is applied only once.
        ' It stays in the connection string for all later calls.
        If lcl_ParametrosConexion <> "" Then
            lcl_ConnectionString = lcl_ConnectionString + lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If

        oCon.Open()
        Dim da As New SqlClient.SqlDataAdapter("", oCon)

        Dim oParam As SqlClient.SqlParameter
        ' The parameters are attached to the adapter's select command only. The insert, update and
        ' delete branches build new commands from the text alone.
        For Each oParam In lcl_Parametros
            da.SelectCommand.Parameters.Add(oParam)
        Next

        ' Only the first six characters, in lower case, choose the branch. A statement with
        ' leading spaces, or one that starts with WITH, matches no case and does not run.
        Select Case LCase(Left(StringQry, 6))
            Case Is = "select"


                da.SelectCommand.CommandText = StringQry

                ' Only the rows are cleared. Columns from an earlier fill remain, and Fill adds
                ' any new ones.
                Datos.Rows.Clear()
                Try
                    ' CantidadRegistros is not updated here; call CuentaRegistros before relying
                    ' on the Indice setter.
                    reg = da.Fill(Datos)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Case Is = "insert"
                da.InsertCommand = New SqlClient.SqlCommand(StringQry, oCon)


                Try
                    reg = da.InsertCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Case Is = "update"

                da.UpdateCommand = New SqlClient.SqlCommand(StringQry, oCon)

                Try
                    reg = da.UpdateCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Case Is = "delete"
                da.DeleteCommand = New SqlClient.SqlCommand(StringQry, oCon)

                Try
                    reg = da.DeleteCommand.ExecuteNonQuery
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
        End Select

        ' The parameters are released, so the next call can add them again.
        da.SelectCommand.Parameters.Clear()
        da.Dispose()
        oCon.Close()

        Return reg
    End Function
    ''' <summary>
    ''' The OleDb-built string, made from the empty provider and data source, replaces the field
    ''' only when the field is empty. Either way, oCon receives the string at the end.
    ''' </summary>
    Sub New()
        'Ponga aquí el código del instructor.
        Dim csb As New OleDb.OleDbConnectionStringBuilder()
        csb.DataSource = lcl_DireccionDatos
        csb.Provider = lcl_ProveedorDeDatos

        If lcl_ConnectionString = "" Then
            lcl_ConnectionString = csb.ConnectionString
        End If

        oCon.ConnectionString = lcl_ConnectionString

    End Sub
    ''' <summary>
    ''' Replaces the contents of Datos with the document list and refreshes CantidadRegistros. BOF
    ''' and EOF keep their values.
    ''' </summary>
    Public Sub RecargaDatosTabla()
        If lcl_ParametrosConexion <> "" Then
            lcl_ConnectionString = lcl_ConnectionString + lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If
        ' The three literal columns have no name, so Fill names them Column1, Column2 and Column3,
        ' which is how CargaDatos finds them. Both dates arrive as dd-MM-yyyy text.
        Dim da As New SqlClient.SqlDataAdapter("SELECT MAEEDO.IDMAEEDO,MAEEDO.TIDO,MAEEDO.NUDO,MAEEDO.ENDO,FORMAT( MAEEDO.FEEMDO,'dd-MM-yyyy') AS EMISION,FORMAT(MAEEDO.FEULVEDO,'dd-MM-yyyy') AS ULTVENCIMIENTO,MAEEDO.KOFUDO,MAEEDO.SUDO,MAEEDO.ESDO,MAEEDO.EMPRESA,MAEEN.NOKOEN,'             ','                                                  ','Sin XML' FROM MAEEDO WITH ( NOLOCK ) LEFT JOIN MAEEN ON MAEEN.KOEN=MAEEDO.ENDO AND MAEEN.SUEN=MAEEDO.SUENDO WHERE NOT EXISTS (SELECT * FROM FMAEDTE WHERE FMAEDTE.IDMAEEDO = MAEEDO.IDMAEEDO ) AND TIDO IN('BLV','FCV','NCV','FDV','GTI','GDV') AND MAEEDO.TIDOELEC = 1", oCon)
        ' Clears the rows but keeps the table's columns.
        Datos.Clear()
        ' Fill opens the closed connection itself and closes it again. An error here is not caught
        ' and reaches the caller.
        lcl_CantidadRegistros = da.Fill(Datos)

        da.Dispose()
        oCon.Close()

        ' Only the index is set here; the fields stay as they were until MoveFirst, Indice or
        ' CargaDatos loads a row.
        If Datos.Rows.Count > 0 Then
            lcl_Indice = 0
        Else
            lcl_Indice = -1
        End If

    End Sub

    ''' <summary>
    ''' Brings the snapshot in line with Datos after EjecutaQry or Eliminar has changed its rows.
    ''' </summary>
    Public Sub CuentaRegistros()
        lcl_CantidadRegistros = Datos.Rows.Count
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of the culture's decimal separator with a dot; in a culture that
    ''' uses a comma, "3,75" becomes "3.75".
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As String) As String
        'Esta función reemplaza el separador de decimales
        CorrigeDecimal = ""
        Dim vSeparadorDecimales As String = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If vSeparadorDecimales <> "." Then
            CorrigeDecimal = Replace(vOriginal, vSeparadorDecimales, ".")
        Else
            CorrigeDecimal = vOriginal
        End If
    End Function
    ''' <summary>
    ''' Assigning the number to the string result formats it with the current culture, so the
    ''' separator to replace is the culture's own.
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As Single) As String
        'Esta función reemplaza el separador de decimales
        CorrigeDecimal = ""
        Dim vSeparadorDecimales As String = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If vSeparadorDecimales <> "." Then
            CorrigeDecimal = vOriginal
            CorrigeDecimal = Replace(CorrigeDecimal, vSeparadorDecimales, ".")
        Else
            CorrigeDecimal = vOriginal
        End If
    End Function
    ''' <summary>
    ''' Formats the Double with the current culture, then swaps the separator; 0,1 becomes "0.1" in
    ''' a culture that uses a comma.
    ''' </summary>
    Private Function CorrigeDecimal(ByVal vOriginal As Double) As String
        'Esta función reemplaza el separador de decimales
        CorrigeDecimal = ""
        Dim vSeparadorDecimales As String = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If vSeparadorDecimales <> "." Then
            CorrigeDecimal = vOriginal
            CorrigeDecimal = Replace(CorrigeDecimal, vSeparadorDecimales, ".")
        Else
            CorrigeDecimal = vOriginal

        End If
    End Function


End Class
