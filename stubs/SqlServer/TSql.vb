' Rewrites, before PostgreSQL sees a batch, exactly the T-SQL forms that the program's queries
' use; everything else passes through unchanged.
Imports System.Text.RegularExpressions

Public Module TSql

    Private Const Opciones As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Public Function Traducir(ByVal sSql As String) As String
        ' Table hints: WITH ( NOLOCK ).
        sSql = Regex.Replace(sSql, "\s+WITH\s*\(\s*NOLOCK\s*\)", "", Opciones)
        ' ODBC date escapes: {d 'yyyy-mm-dd'}.
        sSql = Regex.Replace(sSql, "\{\s*d\s*('[^']*')\s*\}", "DATE $1", Opciones)
        ' FORMAT(date, 'dd-MM-yyyy').
        sSql = Regex.Replace(sSql, "\bFORMAT\s*\(\s*([\w.]+)\s*,\s*'([^']*)'\s*\)",
                             Function(m) "to_char(" & m.Groups(1).Value & ", '" & m.Groups(2).Value.Replace("yyyy", "YYYY").Replace("dd", "DD") & "')", Opciones)
        ' + between two string columns: EDO.TIDO+EDO.NUDO.
        sSql = Regex.Replace(sSql, "\b(\w+\.(?:TIDO|NUDO))\s*\+\s*(\w+\.(?:TIDO|NUDO))\b", "$1||$2", Opciones)
        sSql = Variables(sSql)
        sSql = Top(sSql)
        Return Nombres(sSql)
    End Function

    ' DECLARE @v [AS] type and SET @v = value ahead of the SELECT: each @v in the rest of the
    ' batch becomes CAST(value AS type), so VARCHAR(2) cuts a longer value to two characters as
    ' SQL Server does. A value may itself be a parameter of the RPC (@SUCURSAL).
    Private Function Variables(ByVal sSql As String) As String
        Dim oTipos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim oValores As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim oDeclara As New Regex("^\s*DECLARE\s+(@\w+)\s+(?:AS\s+)?(\w+(?:\s*\(\s*\d+\s*\))?)", Opciones)
        Dim oAsigna As New Regex("^\s*SET\s+(@\w+)\s*=\s*((?:DATE\s+)?'[^']*'|@\w+|-?\d+(?:\.\d+)?)", Opciones)
        Do
            Dim m As Match = oDeclara.Match(sSql)
            If m.Success Then
                oTipos(m.Groups(1).Value) = Regex.Replace(m.Groups(2).Value, "^N?VARCHAR", "VARCHAR", RegexOptions.IgnoreCase)
            Else
                m = oAsigna.Match(sSql)
                If Not m.Success Then Exit Do
                oValores(m.Groups(1).Value) = m.Groups(2).Value
            End If
            sSql = sSql.Substring(m.Length)
        Loop
        If oTipos.Count = 0 Then Return sSql
        Return Regex.Replace(sSql, "@\w+", Function(v) If(oTipos.ContainsKey(v.Value), "CAST(" & If(oValores.ContainsKey(v.Value), oValores(v.Value), "NULL") & " AS " & oTipos(v.Value) & ")", v.Value))
    End Function

    ' SELECT TOP n ... becomes SELECT ... LIMIT n, the LIMIT placed where that SELECT ends: at
    ' the parenthesis that closes its subquery, or at the end of the batch.
    Private Function Top(ByVal sSql As String) As String
        Dim oTop As New Regex("\bSELECT\s+TOP\s+(\d+)\s+", Opciones)
        Dim m As Match = oTop.Match(sSql)
        Do While m.Success
            Dim iFin As Integer = FinDeNivel(sSql, m.Index + m.Length)
            sSql = sSql.Substring(0, m.Index) & "SELECT " & sSql.Substring(m.Index + m.Length, iFin - m.Index - m.Length) & " LIMIT " & m.Groups(1).Value & sSql.Substring(iFin)
            m = oTop.Match(sSql)
        Loop
        Return sSql
    End Function

    ' Select items written name=expr come back as (expr) AS name: in the select list of the
    ' outer SELECT, split at its own commas.
    Private Function Nombres(ByVal sSql As String) As String
        Dim mSelect As Match = Regex.Match(sSql, "^\s*SELECT\s", Opciones)
        If Not mSelect.Success Then Return sSql
        Dim iInicio As Integer = mSelect.Length
        Dim iFin As Integer = FinDeNivel(sSql, iInicio, "FROM")
        Dim aItems As List(Of String) = Partes(sSql.Substring(iInicio, iFin - iInicio))
        Dim bCambio As Boolean = False
        For i As Integer = 0 To aItems.Count - 1
            Dim m As Match = Regex.Match(aItems(i), "^\s*([A-Za-z_]\w*)\s*=(?!=)(.*)$", Opciones)
            If m.Success Then
                aItems(i) = " (" & m.Groups(2).Value.Trim() & ") AS " & m.Groups(1).Value
                bCambio = True
            End If
        Next
        If Not bCambio Then Return sSql
        Return sSql.Substring(0, iInicio) & String.Join(",", aItems) & " " & sSql.Substring(iFin)
    End Function

    ' Where the text that starts at iInicio leaves its level of parentheses: at the closing
    ' parenthesis, at the keyword sPalabra or (with bComa) a comma on the same level, or at the
    ' end. Quoted text is skipped.
    Private Function FinDeNivel(ByVal sSql As String, ByVal iInicio As Integer, Optional ByVal sPalabra As String = Nothing, Optional ByVal bComa As Boolean = False) As Integer
        Dim iNivel As Integer = 0
        Dim i As Integer = iInicio
        Do While i < sSql.Length
            Select Case sSql(i)
                Case "'"c
                    i = sSql.IndexOf("'"c, i + 1)
                    If i < 0 Then Return sSql.Length
                Case "("c
                    iNivel += 1
                Case ")"c
                    If iNivel = 0 Then Return i
                    iNivel -= 1
                Case ","c
                    If iNivel = 0 AndAlso bComa Then Return i
                Case Else
                    If iNivel = 0 AndAlso sPalabra IsNot Nothing AndAlso Regex.IsMatch(sSql.Substring(i), "^\b" & sPalabra & "\b", RegexOptions.IgnoreCase) AndAlso (i = 0 OrElse Not Char.IsLetterOrDigit(sSql(i - 1))) Then Return i
            End Select
            i += 1
        Loop
        Return sSql.Length
    End Function

    ' The comma-separated parts of a list, commas inside parentheses or quotes left alone.
    Private Function Partes(ByVal sLista As String) As List(Of String)
        Dim aPartes As New List(Of String)
        Dim iInicio As Integer = 0
        Do
            Dim iFin As Integer = FinDeNivel(sLista, iInicio, Nothing, True)
            aPartes.Add(sLista.Substring(iInicio, iFin - iInicio))
            If iFin >= sLista.Length Then Exit Do
            iInicio = iFin + 1
        Loop
        Return aPartes
    End Function

End Module
