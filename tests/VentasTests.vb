' Jobs 2, 3 and 8: Ventas Dia and Ventas Mes per branch and in the totals block, and their export.
Public Class VentasTests
    Inherits ConPrograma

    ''' <summary>
    ''' Documents 7 and 8 fall earlier in the month and in the month before, document 6 has
    ''' NUDONODEFI 1, and document 10 belongs to SUR. The setting lists NORTE before CASA, so the
    ''' NORTE block comes first and SUR has none.
    ''' </summary>
    Public Sub New()
        Limpiar()
        Ejecutar("INSERT INTO TABSU (KOSU, NOKOSU) VALUES ('01', 'CASA'), ('02', 'NORTE'), ('03', 'SUR')",
                 "INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, SUDO, FEEMDO, NUDONODEFI, VANEDO, VABRDO) VALUES " &
                 "(1, 'FCV', '1', '01', '2026-03-10', 0, 100, 119), (2, 'FCV', '2', '01', '2026-03-10', 0, 200, 238), " &
                 "(3, 'BLV', '3', '01', '2026-03-10', 0, 1000, 1190), (4, 'NCV', '4', '01', '2026-03-10', 0, 300, 357), " &
                 "(5, 'FDV', '5', '01', '2026-03-10', 0, 100, 119), (6, 'FCV', '6', '01', '2026-03-10', 1, 5000, 5950), " &
                 "(7, 'FCV', '7', '01', '2026-03-02', 0, 400, 476), (8, 'FCV', '8', '01', '2026-02-28', 0, 700, 833), " &
                 "(9, 'BLV', '9', '02', '2026-03-10', 0, 2000, 2380), (10, 'FCV', '10', '03', '2026-03-10', 0, 9000, 9999)")
        Cierre_Diario_Caja.My.MySettings.Default.Sucursales = "NORTE,CASA"
        oPrograma = AbrirPrograma()
        oPrograma.DateTimePicker1.Value = New Date(2026, 3, 10)
    End Sub

    <Fact>
    Public Sub VentasDiaPorSucursalYTotales()
        Assert.Empty(Pulsar(oPrograma.BtnConsultar))
        Assert.Equal("Ventas del Dia:", oPrograma.Label2.Text)
        Dim aFilas = Filas(oPrograma.DataGridView1)
        ' There are five rows per branch (facturas, boletas, credit notes, debit notes, sub total)
        ' for two branches, plus a five-row totals block.
        Assert.Equal(15, aFilas.Count)
        Assert.Equal({"NORTE", "FACTURAS", "0", "0", "0", "0"}, aFilas(0))
        ' IVA is VABRDO minus VANEDO: 2380 - 2000 = 380. The invariant culture puts a comma
        ' between thousands.
        Assert.Equal({"", "BOLETAS", "1", "2,000", "380", "2,380"}, aFilas(1))
        Assert.Equal({"", "SUB TOTAL", "1", "2,000", "380", "2,380"}, aFilas(4))
        ' Another day, another month, NUDONODEFI <> 0 and the branch SUR, not in the setting, are left out.
        Assert.Equal({"CASA", "FACTURAS", "2", "300", "57", "357"}, aFilas(5))
        Assert.Equal({"", "BOLETAS", "1", "1,000", "190", "1,190"}, aFilas(6))
        ' Credit notes count as documents but their amounts are subtracted: NCV 300 net, 357
        ' gross.
        Assert.Equal({"", "NOTAS DE CREDITO", "1", "-300", "-57", "-357"}, aFilas(7))
        Assert.Equal({"", "NOTAS DE DEBITO", "1", "100", "19", "119"}, aFilas(8))
        ' The count is 2+1+1+1 = 5. Net is 300+1000-300+100 = 1100, IVA is 57+190-57+19 = 209, and
        ' the total is 1309.
        Assert.Equal({"", "SUB TOTAL", "5", "1,100", "209", "1,309"}, aFilas(9))
        Assert.Equal({"TOTAL 03/10/2026", "FACTURAS", "2", "300", "57", "357"}, aFilas(10))
        Assert.Equal({"", "BOLETAS", "2", "3,000", "570", "3,570"}, aFilas(11))
        Assert.Equal({"", "NOTAS DE CREDITO", "1", "-300", "-57", "-357"}, aFilas(12))
        ' The totals block adds both listed branches: 5+1 = 6 documents, and 1100+2000 = 3100 net.
        Assert.Equal({"", "TOTAL GENERAL", "6", "3,100", "589", "3,689"}, aFilas(14))
    End Sub

    <Fact>
    Public Sub VentasMesDesdeElPrimeroAlDia()
        Assert.Empty(Pulsar(oPrograma.BtnMes))
        Assert.Equal("Ventas del Mes:", oPrograma.Label2.Text)
        Dim aFilas = Filas(oPrograma.DataGridView1)
        ' Document 7 joins facturas, giving 3 documents and 100+200+400 = 700 net and 19+38+76 =
        ' 133 IVA. Document 8, of the month before, stays out.
        Assert.Equal({"CASA", "FACTURAS", "3", "700", "133", "833"}, aFilas(5))
        Assert.Equal({"", "SUB TOTAL", "6", "1,500", "285", "1,785"}, aFilas(9))
        ' In the month view the totals label reads TOTAL AL.
        Assert.Equal({"TOTAL AL 03/10/2026", "FACTURAS", "3", "700", "133", "833"}, aFilas(10))
        Assert.Equal({"", "TOTAL GENERAL", "7", "3,500", "665", "4,165"}, aFilas(14))
    End Sub

    <Fact>
    Public Sub ExportarVentasEscribeLaHoja()
        Pulsar(oPrograma.BtnConsultar)
        Dim aLineas() As String = Exportado(oPrograma, "Ventas Dia")
        Assert.Equal("VENTAS DEL DIA 03/10/2026", aLineas(0).Split(vbTab(0))(0))
        Assert.Equal("SUCURSAL" & vbTab & "TIPO DOCUMENTO" & vbTab & "CANT. DOC." & vbTab & "MONTO NETO" & vbTab & "MONTO IVA" & vbTab & "MONTO TOTAL", aLineas(2))
        Assert.Equal("CASA" & vbTab & "FACTURAS" & vbTab & "2" & vbTab & "300" & vbTab & "57" & vbTab & "357", aLineas(8))
        Assert.Equal(vbTab & "TOTAL GENERAL" & vbTab & "6" & vbTab & "3100" & vbTab & "589" & vbTab & "3689", aLineas(17))
    End Sub

    ' The day's summary of clsTablaResumen takes its @FECHA from Parametros, which serve again;
    ' another server address keeps the database and the login.
    <Fact>
    Public Sub ResumenDelDiaConFechaEnParametros()
        ' The added invoice is of branch CH on the same day as documents 1 to 6, 9 and 10.
        Ejecutar("INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, SUDO, FEEMDO, VANEDO, VABRDO) VALUES (11, 'FCV', '11', 'CH', '2026-03-10', 100, 119)")
        Dim oResumen As New clsTablaResumen With {.DireccionDatos = "db.example,8058"}
        oResumen.Parametros.Add(New Data.SqlClient.SqlParameter("@FECHA", New Date(2026, 3, 10)))
        oResumen.RecargaDatosTabla()
        oResumen.MoveFirst()
        ' The summary is expected to count only this invoice, with a gross total of 119.
        Assert.Equal(1, oResumen.FACTURAS)
        Assert.Equal(119.0, oResumen.TOTALFACTURAS)
        ' Eight fixture documents plus the added one share the date, giving 9 rows on each call.
        Assert.Equal(9, oResumen.EjecutaQry("SELECT * FROM MAEEDO WHERE FEEMDO = @FECHA"))
        Assert.Equal(9, oResumen.EjecutaQry("SELECT * FROM MAEEDO WHERE FEEMDO = @FECHA"))
    End Sub

End Class
