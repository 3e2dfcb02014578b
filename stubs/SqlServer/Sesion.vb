' One client connection of the SQL Server stand-in: TDS messages in, PostgreSQL's answers out as
' TDS tokens (MS-TDS 2.2).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Public Class Sesion

    ' Message types.
    Private Const TDS_SQLBATCH As Byte = &H1
    Private Const TDS_RPC As Byte = &H3
    Private Const TDS_RESULTADO As Byte = &H4
    Private Const TDS_ATENCION As Byte = &H6
    Private Const TDS_LOGIN7 As Byte = &H10
    Private Const TDS_PRELOGIN As Byte = &H12

    ' DONE status bits.
    Private Const DONE_MAS As Short = &H1
    Private Const DONE_ERROR As Short = &H2
    Private Const DONE_CUENTA As Short = &H10

    ' Latin1_General_CI_AS, the collation sent with every character column.
    Private Shared ReadOnly aColacion() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly oCliente As TcpClient
    Private ReadOnly oRed As NetworkStream
    Private ReadOnly sPostgres As String
    Private oPg As NpgsqlConnection
    Private iTamanoPaquete As Integer = 4096
    Private iNumeroPaquete As Integer

    Public Sub New(ByVal oCliente As TcpClient, ByVal sPostgres As String)
        Me.oCliente = oCliente
        Me.oRed = oCliente.GetStream()
        Me.sPostgres = sPostgres
    End Sub

    Public Sub Atender()
        Try
            Dim iTipo As Byte
            Dim aMensaje() As Byte = LeerMensaje(iTipo)
            Do Until aMensaje Is Nothing
                Select Case iTipo
                    Case TDS_PRELOGIN : Enviar(PreLogin())
                    Case TDS_LOGIN7 : Enviar(Login(aMensaje))
                    Case TDS_SQLBATCH : Enviar(Lote(aMensaje))
                    Case TDS_RPC : Enviar(Rpc(aMensaje))
                    Case TDS_ATENCION : Enviar(Fin(New Escritor, &HFD, &H20, 0, 0))
                End Select
                aMensaje = LeerMensaje(iTipo)
            Loop
        Catch ex As IOException
            ' The client closed the connection.
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If oPg IsNot Nothing Then oPg.Dispose()
            oCliente.Close()
        End Try
    End Sub

#Region "Packets"

    ' Reads one whole message, however many packets it takes; Nothing when the client is gone.
    Private Function LeerMensaje(ByRef iTipo As Byte) As Byte()
        Dim oDatos As New MemoryStream
        Do
            Dim aCabecera() As Byte = LeerExacto(8)
            If aCabecera Is Nothing Then Return Nothing
            iTipo = aCabecera(0)
            Dim aCuerpo() As Byte = LeerExacto(((CInt(aCabecera(2)) << 8) Or aCabecera(3)) - 8)
            If aCuerpo Is Nothing Then Return Nothing
            oDatos.Write(aCuerpo, 0, aCuerpo.Length)
            If (aCabecera(1) And 1) = 1 Then Return oDatos.ToArray()
        Loop
    End Function

    Private Function LeerExacto(ByVal iLargo As Integer) As Byte()
        Dim aDatos(iLargo - 1) As Byte
        Dim iLeidos As Integer = 0
        Do While iLeidos < iLargo
            Dim n As Integer = oRed.Read(aDatos, iLeidos, iLargo - iLeidos)
            If n = 0 Then Return Nothing
            iLeidos += n
        Loop
        Return aDatos
    End Function

    ' Sends a tabular result, split into packets of the negotiated size.
    Private Sub Enviar(ByVal oEscritor As Escritor)
        Dim aDatos() As Byte = oEscritor.Datos()
        Dim iMaximo As Integer = iTamanoPaquete - 8
        Dim iInicio As Integer = 0
        Do
            Dim iLargo As Integer = Math.Min(iMaximo, aDatos.Length - iInicio)
            Dim bUltimo As Boolean = iInicio + iLargo >= aDatos.Length
            iNumeroPaquete = (iNumeroPaquete + 1) Mod 256
            ' Bytes 4 and 5 carry one fixed SPID for every session's packets, where SQL Server
            ' gives each session its own.
            Dim aCabecera() As Byte = {TDS_RESULTADO, CByte(If(bUltimo, 1, 0)), CByte((iLargo + 8) >> 8), CByte((iLargo + 8) And &HFF), 0, &H34, CByte(iNumeroPaquete), 0}
            oRed.Write(aCabecera, 0, 8)
            oRed.Write(aDatos, iInicio, iLargo)
            iInicio += iLargo
            If bUltimo Then Exit Do
        Loop
        oRed.Flush()
    End Sub

#End Region

#Region "Login"

    ' PRELOGIN answer: version 15.0, encryption not supported (so no TLS), no instance, no MARS.
    Private Function PreLogin() As Escritor
        Dim oEscritor As New Escritor
        Dim aOpciones(,) As Integer = {{0, 6}, {1, 1}, {2, 1}, {4, 1}}
        Dim iDesplazamiento As Integer = 4 * 5 + 1
        For i As Integer = 0 To 3
            oEscritor.Bytes(CByte(aOpciones(i, 0)), CByte(iDesplazamiento >> 8), CByte(iDesplazamiento And &HFF), 0, CByte(aOpciones(i, 1)))
            iDesplazamiento += aOpciones(i, 1)
        Next
        oEscritor.Bytes(&HFF, 15, 0, &H7, &HD0, 0, 0, 2, 0, 0)
        Return oEscritor
    End Function

    ' Any login is taken: the user and password of the program's connection string are
    ' placeholders. PostgreSQL is opened here, one connection a session.
    Private Function Login(ByVal aMensaje() As Byte) As Escritor
        Dim oLogin As New Lector(aMensaje)
        oLogin.Posicion = 4 + 4
        Dim iPedido As Integer = oLogin.Entero()
        ' Only the requested packet size and the database name are read from the login; the
        ' database name is only echoed in the ENVCHANGE, and PostgreSQL is opened with its own
        ' connection string.
        oLogin.Posicion = 68
        Dim iPosicionBase As Integer = oLogin.Corto()
        Dim iLargoBase As Integer = oLogin.Corto()
        oLogin.Posicion = iPosicionBase
        Dim sBase As String = oLogin.Unicode(iLargoBase)

        oPg = New NpgsqlConnection(sPostgres)
        oPg.Open()

        Dim oEscritor As New Escritor
        CambioEntorno(oEscritor, 1, sBase, "master")
        oEscritor.Byte1(&HE3).Corto(8).Byte1(7).Byte1(5).Bytes(aColacion).Byte1(0)
        If iPedido >= 512 AndAlso iPedido <= 32767 Then
            CambioEntorno(oEscritor, 4, iPedido.ToString(), iTamanoPaquete.ToString())
        End If
        Dim oAck As New Escritor
        oAck.Byte1(1).Bytes(&H74, 0, 0, &H4).BVarchar("Microsoft SQL Server").Bytes(15, 0, &H7, &HD0)
        oEscritor.Byte1(&HAD).Corto(oAck.Largo).Bytes(oAck.Datos())
        Fin(oEscritor, &HFD, 0, 0, 0)
        If iPedido >= 512 AndAlso iPedido <= 32767 Then iTamanoPaquete = iPedido
        Return oEscritor
    End Function

    Private Shared Sub CambioEntorno(ByVal oEscritor As Escritor, ByVal iTipo As Byte, ByVal sNuevo As String, ByVal sAnterior As String)
        Dim oCambio As New Escritor
        oCambio.Byte1(iTipo).BVarchar(sNuevo).BVarchar(sAnterior)
        oEscritor.Byte1(&HE3).Corto(oCambio.Largo).Bytes(oCambio.Datos())
    End Sub

#End Region

#Region "Requests"

    ' SQL batch: ALL_HEADERS, then the text.
    Private Function Lote(ByVal aMensaje() As Byte) As Escritor
        Dim iCabeceras As Integer = BitConverter.ToInt32(aMensaje, 0)
        Dim sSql As String = Encoding.Unicode.GetString(aMensaje, iCabeceras, aMensaje.Length - iCabeceras)
        Return Ejecutar(sSql, New List(Of NpgsqlParameter), False)
    End Function

    ' RPC: only sp_executesql (procedure id 10) is served: the statement, its declarations, then
    ' its named parameters.
    Private Function Rpc(ByVal aMensaje() As Byte) As Escritor
        Dim oLector As New Lector(aMensaje)
        oLector.Posicion = BitConverter.ToInt32(aMensaje, 0)
        Dim iNombre As Integer = oLector.Corto()
        Dim sProcedimiento As String = If(iNombre = &HFFFF, "#" & oLector.Corto(), oLector.Unicode(iNombre))
        oLector.Corto()
        Dim sSql As String = Nothing
        Dim oParametros As New List(Of NpgsqlParameter)
        Dim iOrden As Integer = 0
        Do While oLector.Posicion < aMensaje.Length
            Dim sNombre As String = oLector.Unicode(oLector.Byte1())
            oLector.Byte1()
            Dim oValor As Object = oLector.Valor()
            ' The second parameter, the declarations, is dropped, so each parameter reaches
            ' PostgreSQL typed by its value alone, where SQL Server types it from those
            ' declarations.
            If iOrden = 0 Then
                sSql = CStr(oValor)
            ElseIf iOrden > 1 Then
                oParametros.Add(New NpgsqlParameter(sNombre.TrimStart("@"c), If(oValor, DBNull.Value)))
            End If
            iOrden += 1
        Loop
        If sProcedimiento <> "#10" AndAlso sProcedimiento.ToLowerInvariant() <> "sp_executesql" Then sSql = Nothing
        Return Ejecutar(sSql, oParametros, True)
    End Function

    ' Runs the rewritten batch and writes each result set (COLMETADATA, ROW..., DONE) or the row
    ' count; PostgreSQL's error becomes an ERROR token.
    Private Function Ejecutar(ByVal sSql As String, ByVal oParametros As List(Of NpgsqlParameter), ByVal bRpc As Boolean) As Escritor
        Dim oEscritor As New Escritor
        Dim iFin As Byte = If(bRpc, &HFE, &HFD)
        Dim iEstado As Short = 0
        Dim lFilas As Long = 0
        Try
            If sSql Is Nothing Then Throw New InvalidOperationException("Only sp_executesql is served.")
            Using oComando As New NpgsqlCommand(TSql.Traducir(sSql), oPg)
                oComando.Parameters.AddRange(oParametros.ToArray())
                Using oLector As NpgsqlDataReader = oComando.ExecuteReader()
                    Dim bResultados As Boolean = False
                    Do
                        If oLector.FieldCount > 0 Then
                            Resultado(oEscritor, oLector, If(bRpc, &HFF, &HFD))
                            bResultados = True
                        End If
                    Loop While oLector.NextResult()
                    If Not bResultados AndAlso oLector.RecordsAffected >= 0 Then
                        iEstado = DONE_CUENTA
                        lFilas = oLector.RecordsAffected
                    End If
                End Using
            End Using
        Catch ex As Exception When TypeOf ex Is NpgsqlException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            Dim sMensaje As String = If(TypeOf ex Is PostgresException, DirectCast(ex, PostgresException).MessageText, ex.Message)
            Console.Error.WriteLine("Error: " & sMensaje & " in: " & sSql)
            Dim oError As New Escritor
            ' Every error goes out as number 50000, state 1, class 16, with a fixed server name,
            ' where SQL Server sends the error's own number and class.
            oError.Entero(50000).Byte1(1).Byte1(16).UsVarchar(sMensaje).BVarchar("db.example").BVarchar("").Entero(1)
            oEscritor.Byte1(&HAA).Corto(oError.Largo).Bytes(oError.Datos())
            iEstado = DONE_ERROR
            If oPg.FullState.HasFlag(Data.ConnectionState.Broken) Then
                oPg.Dispose()
                oPg = New NpgsqlConnection(sPostgres)
                oPg.Open()
            End If
        End Try
        If bRpc Then oEscritor.Byte1(&H79).Entero(0)
        ' The row count of INSERT, UPDATE or DELETE goes with a command other than SELECT (0xC1).
        Return Fin(oEscritor, iFin, iEstado, If(iEstado = DONE_CUENTA, 0, &HC1), lFilas)
    End Function

    Private Shared Function Fin(ByVal oEscritor As Escritor, ByVal iToken As Byte, ByVal iEstado As Short, ByVal iComando As Short, ByVal lFilas As Long) As Escritor
        Return oEscritor.Byte1(iToken).Corto(iEstado).Corto(iComando).Largo8(lFilas)
    End Function

#End Region

#Region "Results"

    ' The TDS types of the answer: int, bigint, float, datetime, bit, or nvarchar for the rest.
    Private Enum Tipo
        Int
        BigInt
        Float
        DateTime
        Bit
        NVarchar
    End Enum

    Private Shared Function TipoDe(ByVal oTipo As Type) As Tipo
        If oTipo Is GetType(Short) OrElse oTipo Is GetType(Integer) Then Return Tipo.Int
        If oTipo Is GetType(Long) Then Return Tipo.BigInt
        ' Decimal and real columns are all sent as 8-byte float, so a decimal loses exactness
        ' beyond a double's precision, where SQL Server would send a decimal column as decimal;
        ' smallint likewise goes out as a 4-byte int.
        If oTipo Is GetType(Decimal) OrElse oTipo Is GetType(Double) OrElse oTipo Is GetType(Single) Then Return Tipo.Float
        If oTipo Is GetType(Date) OrElse oTipo Is GetType(DateTimeOffset) OrElse oTipo Is GetType(DateOnly) Then Return Tipo.DateTime
        If oTipo Is GetType(Boolean) Then Return Tipo.Bit
        Return Tipo.NVarchar
    End Function

    Private Shared Sub Resultado(ByVal oEscritor As Escritor, ByVal oLector As NpgsqlDataReader, ByVal iToken As Byte)
        Dim aTipos(oLector.FieldCount - 1) As Tipo
        oEscritor.Byte1(&H81).Corto(CShort(oLector.FieldCount))
        For i As Integer = 0 To oLector.FieldCount - 1
            aTipos(i) = TipoDe(oLector.GetFieldType(i))
            ' User type 0, flags: nullable.
            oEscritor.Entero(0).Corto(1)
            Select Case aTipos(i)
                Case Tipo.Int : oEscritor.Byte1(&H26).Byte1(4)
                Case Tipo.BigInt : oEscritor.Byte1(&H26).Byte1(8)
                Case Tipo.Float : oEscritor.Byte1(&H6D).Byte1(8)
                Case Tipo.DateTime : oEscritor.Byte1(&H6F).Byte1(8)
                Case Tipo.Bit : oEscritor.Byte1(&H68).Byte1(1)
                Case Tipo.NVarchar : oEscritor.Byte1(&HE7).Corto(8000).Bytes(aColacion)
            End Select
            ' PostgreSQL folds names to lower case; a column without a name goes back unnamed.
            Dim sNombre As String = oLector.GetName(i)
            ' Every name goes out in upper case, where SQL Server returns each name as it was
            ' written.
            oEscritor.BVarchar(If(sNombre = "?column?", "", sNombre.ToUpperInvariant()))
        Next
        Dim lFilas As Long = 0
        Do While oLector.Read()
            oEscritor.Byte1(&HD1)
            For i As Integer = 0 To oLector.FieldCount - 1
                Dim bNulo As Boolean = oLector.IsDBNull(i)
                Dim oValor As Object = If(bNulo, Nothing, oLector.GetValue(i))
                Select Case aTipos(i)
                    Case Tipo.NVarchar
                        If bNulo Then
                            oEscritor.Corto(-1)
                        Else
                            Dim sTexto As String = Convert.ToString(oValor, Globalization.CultureInfo.InvariantCulture)
                            ' Text longer than 4000 characters is cut, where SQL Server would send
                            ' an nvarchar(max) value whole.
                            If sTexto.Length > 4000 Then sTexto = sTexto.Substring(0, 4000)
                            oEscritor.Corto(CShort(sTexto.Length * 2)).Bytes(Encoding.Unicode.GetBytes(sTexto))
                        End If
                    Case Else
                        If bNulo Then
                            oEscritor.Byte1(0)
                        Else
                            Select Case aTipos(i)
                                Case Tipo.Int : oEscritor.Byte1(4).Entero(Convert.ToInt32(oValor))
                                Case Tipo.BigInt : oEscritor.Byte1(8).Largo8(Convert.ToInt64(oValor))
                                Case Tipo.Float : oEscritor.Byte1(8).Bytes(BitConverter.GetBytes(Convert.ToDouble(oValor)))
                                Case Tipo.Bit : oEscritor.Byte1(1).Byte1(If(CBool(oValor), 1, 0))
                                Case Tipo.DateTime
                                    Dim dFecha As Date = If(TypeOf oValor Is DateOnly, DirectCast(oValor, DateOnly).ToDateTime(TimeOnly.MinValue), If(TypeOf oValor Is DateTimeOffset, DirectCast(oValor, DateTimeOffset).DateTime, CDate(oValor)))
                                    ' Days since 1900-01-01, then three-hundredths of a second.
                                    oEscritor.Byte1(8).Entero((dFecha.Date - New Date(1900, 1, 1)).Days).Entero(CInt(Math.Round(dFecha.TimeOfDay.TotalMilliseconds * 0.3)))
                            End Select
                        End If
                End Select
            Next
            lFilas += 1
        Loop
        Fin(oEscritor, iToken, DONE_CUENTA Or DONE_MAS, &HC1, lFilas)
    End Sub

#End Region

End Class
