' Little-endian reading and writing of TDS data.
Imports System.IO
Imports System.Text

Public Class Escritor
    Private ReadOnly oDatos As New MemoryStream

    Public Function Byte1(ByVal iValor As Integer) As Escritor
        oDatos.WriteByte(CByte(iValor And &HFF))
        Return Me
    End Function

    Public Function Bytes(ByVal ParamArray aValores() As Byte) As Escritor
        oDatos.Write(aValores, 0, aValores.Length)
        Return Me
    End Function

    Public Function Corto(ByVal iValor As Integer) As Escritor
        Return Bytes(BitConverter.GetBytes(CUShort(iValor And &HFFFF)))
    End Function

    Public Function Entero(ByVal iValor As Integer) As Escritor
        Return Bytes(BitConverter.GetBytes(iValor))
    End Function

    Public Function Largo8(ByVal lValor As Long) As Escritor
        Return Bytes(BitConverter.GetBytes(lValor))
    End Function

    ' Text with its length in characters in one byte (B_VARCHAR) or two (US_VARCHAR).
    Public Function BVarchar(ByVal sTexto As String) As Escritor
        Return Byte1(sTexto.Length).Bytes(Encoding.Unicode.GetBytes(sTexto))
    End Function

    Public Function UsVarchar(ByVal sTexto As String) As Escritor
        Return Corto(sTexto.Length).Bytes(Encoding.Unicode.GetBytes(sTexto))
    End Function

    Public ReadOnly Property Largo As Integer
        Get
            Return CInt(oDatos.Length)
        End Get
    End Property

    Public Function Datos() As Byte()
        Return oDatos.ToArray()
    End Function
End Class

Public Class Lector
    Private ReadOnly aDatos() As Byte
    Public Posicion As Integer

    Public Sub New(ByVal aDatos() As Byte)
        Me.aDatos = aDatos
    End Sub

    Public Function Byte1() As Integer
        Posicion += 1
        Return aDatos(Posicion - 1)
    End Function

    Public Function Bytes(ByVal iLargo As Integer) As Byte()
        Dim aParte(iLargo - 1) As Byte
        Array.Copy(aDatos, Posicion, aParte, 0, iLargo)
        Posicion += iLargo
        Return aParte
    End Function

    Public Function Corto() As Integer
        Posicion += 2
        Return BitConverter.ToUInt16(aDatos, Posicion - 2)
    End Function

    Public Function Entero() As Integer
        Posicion += 4
        Return BitConverter.ToInt32(aDatos, Posicion - 4)
    End Function

    Public Function Unicode(ByVal iCaracteres As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(iCaracteres * 2))
    End Function

    ' An RPC parameter's TYPE_INFO and value (MS-TDS 2.2.5.4), of the nullable types that
    ' SqlClient sends; Nothing for NULL.
    Public Function Valor() As Object
        Dim iTipo As Integer = Byte1()
        ' Only the parameter types listed here are read; any other type, binary among them, ends
        ' in the FormatException below, where SQL Server accepts it.
        Select Case iTipo
            Case &H26, &H68, &H6D, &H6F
                Byte1()
                Dim iLargo As Integer = Byte1()
                If iLargo = 0 Then Return Nothing
                Return Fijo(iTipo, Bytes(iLargo))
            Case &H6A, &H6C
                Byte1()
                Byte1()
                Dim iEscala As Integer = Byte1()
                Dim iLargo As Integer = Byte1()
                If iLargo = 0 Then Return Nothing
                Dim iSigno As Integer = Byte1()
                Dim aMagnitud As New List(Of Byte)(Bytes(iLargo - 1)) From {0}
                ' Precision is limited to what Decimal holds, so a magnitude beyond about 28
                ' digits throws OverflowException, where SQL Server keeps up to 38 digits.
                Dim dValor As Decimal = CDec(New Numerics.BigInteger(aMagnitud.ToArray())) / CDec(Math.Pow(10, iEscala))
                Return If(iSigno = 1, dValor, -dValor)
            Case &HE7, &HA7
                Dim iMaximo As Integer = Corto()
                Bytes(5)
                Dim aTexto() As Byte
                If iMaximo = &HFFFF Then
                    ' PLP: total length, then chunks until one of length 0.
                    Dim lTotal As Long = BitConverter.ToInt64(Bytes(8), 0)
                    If lTotal = -1 Then Return Nothing
                    Dim oPartes As New MemoryStream
                    Dim iParte As Integer = Entero()
                    Do While iParte > 0
                        oPartes.Write(Bytes(iParte), 0, iParte)
                        iParte = Entero()
                    Loop
                    aTexto = oPartes.ToArray()
                Else
                    Dim iLargo As Integer = Corto()
                    If iLargo = &HFFFF Then Return Nothing
                    aTexto = Bytes(iLargo)
                End If
                ' Non-Unicode text is read as Latin1 whatever collation the client sent, since the
                ' five collation bytes are skipped above; SQL Server would use that collation's
                ' code page.
                Return If(iTipo = &HE7, Encoding.Unicode.GetString(aTexto), Encoding.Latin1.GetString(aTexto))
            Case &H63, &H23
                Entero()
                Bytes(5)
                Dim iLargo As Integer = Entero()
                If iLargo = -1 Then Return Nothing
                Return If(iTipo = &H63, Encoding.Unicode.GetString(Bytes(iLargo)), Encoding.Latin1.GetString(Bytes(iLargo)))
        End Select
        Throw New FormatException("Parameter type 0x" & iTipo.ToString("X2") & " is not served.")
    End Function

    Private Shared Function Fijo(ByVal iTipo As Integer, ByVal aValor() As Byte) As Object
        Select Case aValor.Length
            Case 1 : Return If(iTipo = &H68, CObj(aValor(0) <> 0), CObj(CShort(aValor(0))))
            Case 2 : Return BitConverter.ToInt16(aValor, 0)
            Case 4
                If iTipo = &H6D Then Return BitConverter.ToSingle(aValor, 0)
                Return BitConverter.ToInt32(aValor, 0)
        End Select
        If iTipo = &H6D Then Return BitConverter.ToDouble(aValor, 0)
        If iTipo = &H6F Then
            Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(aValor, 0)).AddMilliseconds(BitConverter.ToUInt32(aValor, 4) / 0.3)
        End If
        Return BitConverter.ToInt64(aValor, 0)
    End Function
End Class
