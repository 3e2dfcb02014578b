' Stand-in for the ERP's SQL Server, which can't be had here: a small TDS 7.4 server, as far as
' Mono's SqlClient uses it, that hands each batch to PostgreSQL through Npgsql after TSql.Traducir
' has rewritten the T-SQL forms that the program's queries use.
'
' Usage: dotnet SqlServer.dll [port]   (8058 by default; the PostgreSQL connection string comes
' from the environment variable PG_CONEXION).
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Servidor

    Sub Main(ByVal aArgumentos() As String)
        Dim iPuerto As Integer = If(aArgumentos.Length > 0, CInt(aArgumentos(0)), 8058)
        Dim sPostgres As String = If(Environment.GetEnvironmentVariable("PG_CONEXION"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=rd083bd02")
        Dim oEscucha As New TcpListener(IPAddress.Loopback, iPuerto)
        oEscucha.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & iPuerto)
        Do
            Dim oCliente As TcpClient = oEscucha.AcceptTcpClient()
            ' One thread a connection; SqlClient keeps its connections in a pool.
            Dim oHilo As New Thread(Sub() Call New Sesion(oCliente, sPostgres).Atender())
            oHilo.IsBackground = True
            oHilo.Start()
        Loop
    End Sub

End Module
