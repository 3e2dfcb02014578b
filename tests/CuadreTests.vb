' Jobs 4, 5 and 9: the cash reconciliation per branch and payment type, and its export.
Public Class CuadreTests
    Inherits ConPrograma

    ' Columns: branch, type, received, assigned on the day, to the current account, advances,
    ' change, cheques due later, payments to payments (Pagos a DP).
    Public Sub New()
        Limpiar()
        Ejecutar("INSERT INTO TABSU (KOSU, NOKOSU) VALUES ('01', 'CASA'), ('002', 'NORTE')",
                 "INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, SUDO, FEEMDO) VALUES (1, 'FCV', '1', '01', '2026-03-10'), " &
                 "(2, 'FCV', '2', '01', '2026-03-05'), (3, 'NCV', '3', '01', '2026-03-10'), (4, 'NCV', '4', '01', '2026-03-05'), " &
                 "(5, 'FCV', '5', '002', '2026-03-10'), (6, 'NCV', '6', '002', '2026-03-10')",
                 "INSERT INTO MAEDPCE (IDMAEDPCE, TIDP, NUDP, FEEMDP, FEVEDP, SUREDP, VADP) VALUES " &
                 "(1, 'CHV', 'C1', '2026-03-10', '2026-04-10', '01', 1000), (2, 'EFV', 'E1', '2026-03-10', '2026-03-10', '01', 5000), " &
                 "(3, 'TJV', 'T1', '2026-03-10', '2026-03-10', '01', 500), (4, 'ncv', 'N1', '2026-03-10', '2026-03-10', '01', 800), " &
                 "(5, 'EFC', 'F1', '2026-03-10', '2026-03-10', '01', 1000), (6, 'ATB', 'A1', '2026-03-10', '2026-03-10', '01', 900), " &
                 "(7, 'DEP', 'D1', '2026-03-10', '2026-03-10', '01', 700), (8, 'EFV', 'E2', '2026-03-10', '2026-03-10', '002', 3000), " &
                 "(9, 'EFV', 'E3', '2026-03-02', '2026-03-02', '01', 200), (10, 'EFV', 'E0', '2026-02-27', '2026-02-27', '01', 999), " &
                 "(11, 'TJV', 'T2', '2026-03-10', '2026-03-10', '01', 500), (12, 'ncv', 'N2', '2026-03-10', '2026-03-10', '002', 400), " &
                 "(13, 'EFC', 'F2', '2026-03-10', '2026-03-10', '002', 300)",
                 "INSERT INTO MAEDPCD (IDMAEDPCE, VAASDP, TIDOPA, IDRST, ARCHIRST) VALUES " &
                 "(1, 600, 'FCV', 1, 'MAEEDO'), (1, 400, 'FCV', 2, 'MAEEDO'), (2, 4950, 'FCV', 1, 'MAEEDO'), " &
                 "(3, 700, 'FCV', 1, 'MAEEDO'), (4, 500, 'FCV', 1, 'MAEEDO'), (4, 300, 'FCV', 2, 'MAEEDO'), " &
                 "(5, 600, 'NCV', 3, 'MAEEDO'), (6, 900, 'CHV', 1, 'MAEDPCE'), (7, 700, 'CHV', 1, 'MAEDPCE'), " &
                 "(9, 200, 'FCV', 2, 'MAEEDO'), (5, 200, 'NCV', 4, 'MAEEDO'), (12, 300, 'FCV', 5, 'MAEEDO'), " &
                 "(12, 50, 'CHV', 8, 'MAEDPCE'), (13, 500, 'NCV', 6, 'MAEEDO'), (13, 100, 'NCV', 99, 'MAEEDO')")
        Cierre_Diario_Caja.My.MySettings.Default.Sucursales = "CASA,NORTE"
        oPrograma = AbrirPrograma()
        oPrograma.DateTimePicker1.Value = New Date(2026, 3, 10)
    End Sub

    ' The rows that both views share. NORTE, of a three-character code, holds the cash advance E2,
    ' shown in full, and the credit note N2 and the EFC F2, each with a remainder.
    Private Shared Sub Comunes(ByVal aFilas As List(Of String()))
        Assert.Equal(24, aFilas.Count)
        ' C1 settles two documents: its 1000 counts once; it is due after the day.
        Assert.Equal({"CASA", "CHV", "1000", "600", "400", "0", "0", "1000", "0"}, aFilas(0))
        ' T1 assigns 200 more than it received; T2 is a 500 advance: 300 are left, counted once.
        Assert.Equal({"", "TJV", "1000", "700", "0", "300", "0", "0", "0"}, aFilas(2))
        ' N1 settles two documents: its 800 counts once, and nothing is left as an advance.
        Assert.Equal({"", "ncv", "800", "500", "300", "0", "0", "0", "0"}, aFilas(3))
        ' F1 pays out 1000 against credit notes of 600 (of the day) and 200 (older): the day's
        ' part takes what the account part leaves, and nothing remains.
        Assert.Equal({"", "EFC", "-1000", "-800", "-200", "0", "0", "0", "0"}, aFilas(4))
        ' A1 and D1 settle a payment, a paid document without FEEMDO: Pagos a DP.
        Assert.Equal({"", "ATB", "900", "0", "0", "0", "0", "0", "900"}, aFilas(5))
        Assert.Equal({"", "DEP", "700", "0", "0", "0", "0", "0", "700"}, aFilas(6))
        Assert.Equal({"NORTE", "CHV", "0", "0", "0", "0", "0", "0", "0"}, aFilas(8))
        Assert.Equal({"", "EFV", "3000", "0", "0", "3000", "0", "0", "0"}, aFilas(9))
        ' N2 and F2 each settle one item without FEEMDO (a payment, a missing document): Pagos a DP.
        Assert.Equal({"", "ncv", "400", "300", "0", "50", "0", "0", "50"}, aFilas(11))
        Assert.Equal({"", "EFC", "-300", "-500", "0", "300", "0", "0", "-100"}, aFilas(12))
        ' The branch's advances include those of ncv and EFC.
        Assert.Equal({"TOTALES", "", "3100", "-200", "0", "3350", "0", "0", "-50"}, aFilas(15))
        Assert.Equal({"TOTAL GENERAL", "CHV", "1000", "600", "400", "0", "0", "1000", "0"}, aFilas(16))
        Assert.Equal({"", "ncv", "1200", "800", "300", "50", "0", "0", "50"}, aFilas(19))
        Assert.Equal({"", "EFC", "-1300", "-1300", "-200", "300", "0", "0", "-100"}, aFilas(20))
        Assert.Equal({"", "DEP", "700", "0", "0", "0", "0", "0", "700"}, aFilas(22))
    End Sub

    <Fact>
    Public Sub CuadreDiaPorTipoYSucursal()
        Assert.Empty(Pulsar(oPrograma.BtnCuadreDia))
        Assert.Equal("Cuadre del Dia:", oPrograma.Label2.Text)
        Dim aFilas = Filas(oPrograma.DataGridView2)
        Comunes(aFilas)
        ' E1 leaves 50 unassigned, an advance under 100 shown as 0; E3 and E0 are of other days.
        Assert.Equal({"", "EFV", "5000", "4950", "0", "0", "0", "0", "0"}, aFilas(1))
        Assert.Equal({"TOTALES", "", "8400", "5950", "500", "300", "0", "1000", "1600"}, aFilas(7))
        Assert.Equal({"", "EFV", "8000", "4950", "0", "3000", "0", "0", "0"}, aFilas(17))
        Assert.Equal({"TOTALES", "", "11500", "5750", "500", "3650", "0", "1000", "1550"}, aFilas(23))
    End Sub

    <Fact>
    Public Sub CuadreMesDesdeElPrimeroAlDia()
        Assert.Empty(Pulsar(oPrograma.BtnCuadreMes))
        Assert.Equal("Cuadre del Mes:", oPrograma.Label2.Text)
        Dim aFilas = Filas(oPrograma.DataGridView2)
        Comunes(aFilas)
        ' E3, on the 2nd, joins E1; E0, of the month before, is left out.
        Assert.Equal({"", "EFV", "5200", "5150", "0", "0", "0", "0", "0"}, aFilas(1))
        Assert.Equal({"TOTALES", "", "8600", "6150", "500", "300", "0", "1000", "1600"}, aFilas(7))
        Assert.Equal({"TOTALES", "", "11700", "5950", "500", "3650", "0", "1000", "1550"}, aFilas(23))
    End Sub

    <Fact>
    Public Sub ExportarCuadreEscribeLaHoja()
        Pulsar(oPrograma.BtnCuadreDia)
        Dim aLineas() As String = Exportado(oPrograma, "CUADRE DE CAJAS")
        Assert.Equal("CUADRE DEL DIA 03/10/2026", aLineas(0).Split(vbTab(0))(0))
        Assert.Equal(String.Join(vbTab, {"SUCURSAL", "TIPO PAGO", "VALOR PAGO", "ASIG. DIA", "ASIG. CTACTE", "ANTICIPOS", "VUELTOS", "CHEQUES A FECHA", "PAGOS A DP"}), aLineas(2))
        Assert.Equal(String.Join(vbTab, {"CASA", "CHV", "1000", "600", "400", "0", "0", "1000", "0"}), aLineas(3))
        Assert.Equal(String.Join(vbTab, {"TOTALES", "", "11500", "5750", "500", "3650", "0", "1000", "1550"}), aLineas(26))
    End Sub

    ' A query that keeps failing is given up after a few attempts: its error is shown once, and
    ' the view still ends with its general block.
    <Fact>
    Public Sub ConsultaQueFallaAvisaYTermina()
        Ejecutar("ALTER TABLE MAEDPCD RENAME TO MAEDPCD_")
        Try
            Dim aMensajes As List(Of String) = Pulsar(oPrograma.BtnCuadreDia)
            Assert.Single(aMensajes)
            Assert.Contains("maedpcd", aMensajes(0).ToLowerInvariant())
            Assert.Equal({"TOTAL GENERAL", "CHV", "0", "0", "0", "0", "0", "0", "0"}, Filas(oPrograma.DataGridView2)(0))
        Finally
            Ejecutar("ALTER TABLE MAEDPCD_ RENAME TO MAEDPCD")
        End Try
    End Sub

    ' The record methods of the class behind both views leave Datos as the database holds it and
    ' the connection closed. QUERY, which Guardar and Eliminar write to, is no table of the ERP.
    <Fact>
    Public Sub RegistrosDeCajaSinCambioFallidoNiConexionAbierta()
        Dim oCaja As New clsTablaQUERYCAJADIA With {.Sucursal = "01", .FechaInicial = New Date(2026, 3, 10), .FechaFinal = New Date(2026, 3, 10)}
        oCaja.RecargaDatosTabla()
        Dim iFilas As Integer = oCaja.Count
        oCaja.MoveFirst()
        oCaja.NuevoRegistro()
        oCaja.Cancelar()
        Assert.Equal(iFilas, oCaja.Count)
        Assert.Equal("A1", oCaja.NUDP)
        oCaja.NUDP = "X1"
        Assert.Single(Mensajes(Sub() oCaja.Guardar()))
        Assert.Equal("A1", oCaja.Datos.Rows(0)("NUDP"))
        Assert.Single(Mensajes(Sub() oCaja.Eliminar()))
        Assert.Equal(iFilas, oCaja.Count)
        oCaja.NuevoRegistro()
        Assert.Single(Mensajes(Sub() oCaja.Eliminar()))
        ' Another server address keeps the database and the login; the parameters serve again.
        oCaja.DireccionDatos = "db.example,8058"
        oCaja.Parametros.Add(New Data.SqlClient.SqlParameter("@SUREDP", "002"))
        Assert.Equal(3, oCaja.EjecutaQry("SELECT * FROM MAEDPCE WHERE SUREDP = @SUREDP"))
        Assert.Equal(3, oCaja.EjecutaQry("SELECT * FROM MAEDPCE WHERE SUREDP = @SUREDP"))
    End Sub

End Class
