' Job 10: the branches' order, kept in My.Settings.Sucursales.
Public Class SucursalesTests

    ''' <summary>
    ''' This is the settings instance that every test shares. The constructor overwrites Sucursales
    ''' so each test starts from the order SUR, CASA MATRIZ, NORTE.
    ''' </summary>
    Private ReadOnly oAjustes As Cierre_Diario_Caja.My.MySettings = Cierre_Diario_Caja.My.MySettings.Default

    Public Sub New()
        Limpiar()
        Ejecutar("INSERT INTO TABSU (KOSU, NOKOSU) VALUES ('01', 'CASA MATRIZ'), ('02', 'NORTE'), ('03', 'SUR')")
        oAjustes.Sucursales = "SUR,CASA MATRIZ,NORTE"
    End Sub

    ''' <summary>
    ''' Takes the first column of each row, the branch name.
    ''' </summary>
    Private Shared Function Nombres(ByVal oForma As FrmSucursales) As String()
        Return Filas(oForma.DataGridView1).Select(Function(f) f(0)).ToArray()
    End Function

    <Fact>
    Public Sub OrdenGuardadoSeMueveYSeGuarda()
        Dim oForma As New FrmSucursales
        oForma.Show()
        Assert.Equal({"SUR", "CASA MATRIZ", "NORTE"}, Nombres(oForma))

        ' From row 2 (NORTE), Subir moves it to row 1, then to row 0; a third Subir at the top
        ' changes nothing. Likewise, the third Bajar below finds NORTE already last.
        oForma.DataGridView1.CurrentCell = oForma.DataGridView1.Rows(2).Cells(0)
        Pulsar(oForma.BtnSubir)
        Assert.Equal({"SUR", "NORTE", "CASA MATRIZ"}, Nombres(oForma))
        Pulsar(oForma.BtnSubir)
        Pulsar(oForma.BtnSubir)
        Assert.Equal({"NORTE", "SUR", "CASA MATRIZ"}, Nombres(oForma))
        Pulsar(oForma.BtnBajar)
        Pulsar(oForma.BtnBajar)
        Pulsar(oForma.BtnBajar)
        Assert.Equal({"SUR", "CASA MATRIZ", "NORTE"}, Nombres(oForma))

        oForma.DataGridView1.CurrentCell = oForma.DataGridView1.Rows(0).Cells(0)
        ' SUR moves from first to second, giving CASA MATRIZ,SUR,NORTE. Aceptar saves and closes
        ' the form, and Reload rereads the stored value rather than the one in memory.
        Pulsar(oForma.BtnBajar)
        Pulsar(oForma.BtnAceptar)
        oAjustes.Reload()
        Assert.Equal("CASA MATRIZ,SUR,NORTE", oAjustes.Sucursales)
        Assert.True(oForma.IsDisposed)
    End Sub

    <Fact>
    Public Sub CancelarDejaElOrden()
        Dim oForma As New FrmSucursales
        oForma.Show()
        oForma.DataGridView1.CurrentCell = oForma.DataGridView1.Rows(1).Cells(0)
        Pulsar(oForma.BtnSubir)
        ' Cancelar keeps the stored order even after a row was moved.
        Pulsar(oForma.BtnCancelar)
        Assert.Equal("SUR,CASA MATRIZ,NORTE", oAjustes.Sucursales)
    End Sub

End Class
