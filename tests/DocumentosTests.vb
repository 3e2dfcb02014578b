' Jobs 6 and 7: the documents without electronic signature and those saved as non-electronic.
Public Class DocumentosTests
    Inherits ConPrograma

    ''' <summary>
    ''' Each test starts from emptied tables and from the main window that AbrirPrograma opens after
    ''' its login. The documents are inserted only afterwards, by whichever test needs them.
    ''' </summary>
    Public Sub New()
        Limpiar()
        oPrograma = AbrirPrograma()
    End Sub

    ''' <summary>
    ''' Of the four documents, only 1 and 3 get a FMAEDTE row. Document 2 is the single unsigned one
    ''' the tests expect, although document 4, an NVV, also lacks a FMAEDTE row. Document 3 is the
    ''' only one with TIDOELEC 0. Dates are expected back as day-month-year text.
    ''' </summary>
    Private Sub Documentos()
        Ejecutar("INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, SUDO, FEEMDO, TIDOELEC) VALUES (1, 'FCV', '0000000001', '01', '2026-03-10', 1), " &
                 "(2, 'BLV', '0000000002', '02', '2026-03-09', 1), (3, 'NCV', '0000000003', '01', '2026-03-08', 0), " &
                 "(4, 'NVV', '0000000004', '01', '2026-03-08', 1)",
                 "INSERT INTO FMAEDTE (IDMAEEDO) VALUES (1), (3)")
    End Sub

    <Fact>
    Public Sub SinFirmarListaLosDocumentosSinFmaedte()
        Documentos()
        Assert.Empty(Pulsar(oPrograma.BtnDocSinFirmar))
        ' The document lists are expected in DataGridView3, with the sales grid hidden.
        Assert.True(oPrograma.DataGridView3.Visible)
        Assert.False(oPrograma.DataGridView2.Visible)
        Assert.Equal({({"02", "BLV", "0000000002", "09-03-2026", "Sin XML"})}, Filas(oPrograma.DataGridView3))
    End Sub

    <Fact>
    Public Sub NoElectronicosListaLosGuardadosConTidoelecCero()
        Documentos()
        Assert.Empty(Pulsar(oPrograma.BtnDocNoElectronicos))
        Assert.True(oPrograma.DataGridView3.Visible)
        Assert.Equal({({"01", "NCV", "0000000003", "08-03-2026", "Guardado como no electronico"})}, Filas(oPrograma.DataGridView3))
    End Sub

    <Fact>
    Public Sub SinDocumentosLaGrillaQuedaVacia()
        Ejecutar("INSERT INTO MAEEDO (IDMAEEDO, TIDO, NUDO, SUDO, FEEMDO, TIDOELEC) VALUES (1, 'FCV', '0000000001', '01', '2026-03-10', 1)",
                 "INSERT INTO FMAEDTE (IDMAEEDO) VALUES (1)")
        ' A placeholder row put in before each click: both lists must clear it when no document
        ' qualifies, not just add nothing.
        oPrograma.DataGridView3.Rows.Add("x", "x", "x", "x", "x")
        Pulsar(oPrograma.BtnDocSinFirmar)
        Assert.Empty(Filas(oPrograma.DataGridView3))
        Pulsar(oPrograma.BtnDocNoElectronicos)
        Assert.Empty(Filas(oPrograma.DataGridView3))
    End Sub

    ' The list's class keeps its connection usable: another server address keeps the database and
    ' the login, removing a document absent from Datos fails without leaving the connection open,
    ' and the parameters serve again.
    <Fact>
    Public Sub DocumentosConParametrosSeConsultanOtraVez()
        Documentos()
        ' The address differs from the one in sConexion, yet the queries below are expected to
        ' reach the same rows.
        Dim oDocumentos As New clsTablaQUERYSINFIRMAR With {.ConnectionString = sConexion, .DireccionDatos = "db.example,8058"}
        oDocumentos.RecargaDatosTabla()
        ' The new row is never stored, so Eliminar on it is expected to raise exactly one message.
        oDocumentos.NuevoRegistro()
        Assert.Single(Mensajes(Sub() oDocumentos.Eliminar()))
        oDocumentos.Parametros.Add(New Data.SqlClient.SqlParameter("@TIDOELEC", 1))
        ' Three of the four documents have TIDOELEC 1; the second identical call checks that the
        ' same Parametros can be bound again.
        Assert.Equal(3, oDocumentos.EjecutaQry("SELECT * FROM MAEEDO WHERE TIDOELEC = @TIDOELEC"))
        Assert.Equal(3, oDocumentos.EjecutaQry("SELECT * FROM MAEEDO WHERE TIDOELEC = @TIDOELEC"))
    End Sub

End Class
