Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the documents that have no electronic signature (no FMAEDTE row).
    ''' </summary>
    Private Sub BtnDocSinFirmar_Click(sender As Object, e As EventArgs) Handles BtnDocSinFirmar.Click
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Documentos sin Firmar:"
        Dim oDocumentos As New clsTablaQUERYSINFIRMAR With {.ConnectionString = sConexion}
        oDocumentos.RecargaDatosTabla()
        MuestraDocumentos(oDocumentos)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lists the documents of the same types whose SII folio was saved as non-electronic
    ''' (MAEEDO.TIDOELEC = 0), in the columns of RecargaDatosTabla's query.
    ''' </summary>
    Private Sub BtnDocNoElectronicos_Click(sender As Object, e As EventArgs) Handles BtnDocNoElectronicos.Click
        Me.Cursor = Cursors.WaitCursor
        Label2.Text = "Documentos No Electronicos:"
        Dim oDocumentos As New clsTablaQUERYSINFIRMAR With {.ConnectionString = sConexion}
        oDocumentos.Parametros.Add(New SqlClient.SqlParameter("@TIDOELEC", 0))
        oDocumentos.EjecutaQry("SELECT MAEEDO.IDMAEEDO,MAEEDO.TIDO,MAEEDO.NUDO,MAEEDO.ENDO,FORMAT( MAEEDO.FEEMDO,'dd-MM-yyyy') AS EMISION,FORMAT(MAEEDO.FEULVEDO,'dd-MM-yyyy') AS ULTVENCIMIENTO,MAEEDO.KOFUDO,MAEEDO.SUDO,MAEEDO.ESDO,MAEEDO.EMPRESA,MAEEN.NOKOEN,'             ','                                                  ','Guardado como no electronico' FROM MAEEDO WITH ( NOLOCK ) LEFT JOIN MAEEN ON MAEEN.KOEN=MAEEDO.ENDO AND MAEEN.SUEN=MAEEDO.SUENDO WHERE TIDO IN('BLV','FCV','NCV','FDV','GTI','GDV') AND MAEEDO.TIDOELEC = @TIDOELEC")
        MuestraDocumentos(oDocumentos)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows DataGridView3 with one row per document loaded in oDocumentos: branch, type,
    ''' number, issue date and the query's status column.
    ''' </summary>
    Private Sub MuestraDocumentos(ByVal oDocumentos As clsTablaQUERYSINFIRMAR)
        DataGridView2.Visible = False
        DataGridView3.Visible = True
        DataGridView3.Rows.Clear()
        oDocumentos.MoveFirst()
        Do Until oDocumentos.EOF
            DataGridView3.Rows.Add(oDocumentos.SUDO, oDocumentos.TIDO, oDocumentos.NUDO, oDocumentos.EMISION, oDocumentos.Column3)
            oDocumentos.MoveNext()
        Loop
    End Sub

End Class
