' Stand-in for Microsoft.Office.Interop.Excel: Excel and COM can't be had here. It holds only what
' Form1's export calls. The workbook keeps what the program writes; when Visible becomes True,
' where Excel would show the workbook, each sheet's values go to a tab-separated text file named
' after the sheet in the temp folder, one line a row, and that file's path is printed.

Public Enum Constants
    xlCenter = -4108
End Enum

Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks
    Public ReadOnly Property ActiveWindow As New Window

    Private lcl_Visible As Boolean

    Public Property Visible As Boolean
        Get
            Return lcl_Visible
        End Get
        Set(ByVal value As Boolean)
            lcl_Visible = value
            If Not value Then Exit Property
            For Each oLibro As Workbook In Workbooks.Libros
                For Each oHoja As Worksheet In oLibro.Worksheets.Hojas
                    Console.WriteLine(oHoja.Escribir())
                Next
            Next
        End Set
    End Property
End Class

Public Class Window
    Public Property FreezePanes As Boolean
End Class

Public Class Workbooks
    Friend ReadOnly Libros As New List(Of Workbook)

    Public Function Add() As Workbook
        Dim oLibro As New Workbook
        Libros.Add(oLibro)
        Return oLibro
    End Function
End Class

Public Class Workbook
    ' A new workbook has one sheet, as Excel's default.
    Public ReadOnly Property Worksheets As New Sheets
End Class

Public Class Sheets
    Friend ReadOnly Hojas As New List(Of Worksheet) From {New Worksheet With {.Name = "Hoja1"}}

    ' Sheets are numbered from 1.
    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            Return Hojas(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    Public Property Name As String

    ' Cell values by (row, column), both from 1.
    Friend ReadOnly Celdas As New Dictionary(Of Tuple(Of Integer, Integer), Object)
    ' One Range object an address, so that its formats are kept between calls.
    Private ReadOnly Rangos As New Dictionary(Of String, Range)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            Dim sDireccion As String = CStr(Cell1) & If(Cell2 Is Nothing, "", ":" & CStr(Cell2))
            If Not Rangos.ContainsKey(sDireccion) Then Rangos(sDireccion) = New Range(Me, sDireccion)
            Return Rangos(sDireccion)
        End Get
    End Property

    ' Writes the values, tab-separated, to <temp>/<Name>.tsv and returns the file's path.
    Friend Function Escribir() As String
        Dim iFilas As Integer = 0, iColumnas As Integer = 0
        For Each oCelda In Celdas.Keys
            iFilas = Math.Max(iFilas, oCelda.Item1)
            iColumnas = Math.Max(iColumnas, oCelda.Item2)
        Next
        Dim oTexto As New System.Text.StringBuilder
        For iFila As Integer = 1 To iFilas
            Dim aValores(iColumnas - 1) As String
            For iColumna As Integer = 1 To iColumnas
                Dim oValor As Object = Nothing
                Celdas.TryGetValue(Tuple.Create(iFila, iColumna), oValor)
                aValores(iColumna - 1) = Convert.ToString(oValor, Globalization.CultureInfo.InvariantCulture)
            Next
            oTexto.AppendLine(String.Join(vbTab, aValores))
        Next
        Dim sRuta As String = IO.Path.Combine(IO.Path.GetTempPath(), Name & ".tsv")
        IO.File.WriteAllText(sRuta, oTexto.ToString())
        Return sRuta
    End Function
End Class

Public Class Range
    Private ReadOnly lcl_Hoja As Worksheet
    Private ReadOnly lcl_Fila1, lcl_Columna1, lcl_Fila2, lcl_Columna2 As Integer

    Public ReadOnly Property Font As New Font
    Public ReadOnly Property Interior As New Interior
    Public Property HorizontalAlignment As Object
    Public Property NumberFormat As Object
    Public Property ColumnWidth As Object

    ' The address is one cell ("B7") or a span of two ("A3:I3").
    Friend Sub New(ByVal oHoja As Worksheet, ByVal sDireccion As String)
        lcl_Hoja = oHoja
        Dim aCeldas() As String = sDireccion.Split(":"c)
        Celda(aCeldas(0), lcl_Fila1, lcl_Columna1)
        Celda(aCeldas(aCeldas.Length - 1), lcl_Fila2, lcl_Columna2)
    End Sub

    Private Shared Sub Celda(ByVal sCelda As String, ByRef iFila As Integer, ByRef iColumna As Integer)
        Dim sLetras As String = sCelda.Trim().ToUpperInvariant().TrimEnd("0123456789".ToCharArray())
        iColumna = 0
        For Each cLetra As Char In sLetras
            iColumna = iColumna * 26 + (AscW(cLetra) - AscW("A"c) + 1)
        Next
        iFila = CInt(sCelda.Trim().Substring(sLetras.Length))
    End Sub

    ' Reading gives the first cell's value; writing sets every cell of the span.
    Public Property Value As Object
        Get
            Dim oValor As Object = Nothing
            lcl_Hoja.Celdas.TryGetValue(Tuple.Create(lcl_Fila1, lcl_Columna1), oValor)
            Return oValor
        End Get
        Set(ByVal value As Object)
            For iFila As Integer = lcl_Fila1 To lcl_Fila2
                For iColumna As Integer = lcl_Columna1 To lcl_Columna2
                    lcl_Hoja.Celdas(Tuple.Create(iFila, iColumna)) = value
                Next
            Next
        End Set
    End Property

    Public Sub [Select]()
    End Sub
End Class

' Colours, as in Excel, are OLE numbers (&HBBGGRR); a value of another kind is refused.
Public MustInherit Class ConColor
    Private lcl_Color As Integer

    Public Property Color As Object
        Get
            Return lcl_Color
        End Get
        Set(ByVal value As Object)
            lcl_Color = CInt(value)
        End Set
    End Property
End Class

Public Class Font
    Inherits ConColor
    Public Property Size As Object
    Public Property Bold As Object
End Class

Public Class Interior
    Inherits ConColor
End Class
