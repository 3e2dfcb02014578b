<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Sucursal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TipoDocumento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CantDocumentos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MontoNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MontoIva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MontoTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnConsultar = New System.Windows.Forms.Button()
        Me.BtnMes = New System.Windows.Forms.Button()
        Me.BtnExportar = New System.Windows.Forms.Button()
        Me.BtnSucursales = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnCuadreDia = New System.Windows.Forms.Button()
        Me.BtnCuadreMes = New System.Windows.Forms.Button()
        Me.BtnDocSinFirmar = New System.Windows.Forms.Button()
        Me.BtnDocNoElectronicos = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValorPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AsigDia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AsigCtaCte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Anticipos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Vueltos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChequesaFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PagosDP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.SucursalDocSF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TipoDocSF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumeroDocSF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EmisionDocSF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EstadoDocSF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Fecha:"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(59, 7)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(92, 20)
        Me.DateTimePicker1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.DateTimePicker1, "Fecha del informe")
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Sucursal, Me.TipoDocumento, Me.CantDocumentos, Me.MontoNeto, Me.MontoIva, Me.MontoTotal})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 50)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(845, 320)
        Me.DataGridView1.TabIndex = 2
        '
        'Sucursal
        '
        Me.Sucursal.HeaderText = "Sucursal"
        Me.Sucursal.Name = "Sucursal"
        Me.Sucursal.ReadOnly = True
        Me.Sucursal.Width = 200
        '
        'TipoDocumento
        '
        Me.TipoDocumento.HeaderText = "Tipo Documento"
        Me.TipoDocumento.Name = "TipoDocumento"
        Me.TipoDocumento.ReadOnly = True
        Me.TipoDocumento.Width = 150
        '
        'CantDocumentos
        '
        Me.CantDocumentos.HeaderText = "Cant. Documentos"
        Me.CantDocumentos.Name = "CantDocumentos"
        Me.CantDocumentos.ReadOnly = True
        '
        'MontoNeto
        '
        Me.MontoNeto.HeaderText = "Monto Neto"
        Me.MontoNeto.Name = "MontoNeto"
        Me.MontoNeto.ReadOnly = True
        '
        'MontoIva
        '
        Me.MontoIva.HeaderText = "Monto IVA"
        Me.MontoIva.Name = "MontoIva"
        Me.MontoIva.ReadOnly = True
        '
        'MontoTotal
        '
        Me.MontoTotal.HeaderText = "Monto Total"
        Me.MontoTotal.Name = "MontoTotal"
        Me.MontoTotal.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Cuadre del Dia:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(794, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Acumulado:"
        Me.Label3.Visible = False
        '
        'BtnConsultar
        '
        Me.BtnConsultar.Location = New System.Drawing.Point(157, 4)
        Me.BtnConsultar.Name = "BtnConsultar"
        Me.BtnConsultar.Size = New System.Drawing.Size(75, 23)
        Me.BtnConsultar.TabIndex = 6
        Me.BtnConsultar.Text = "Ventas Dia"
        Me.ToolTip1.SetToolTip(Me.BtnConsultar, "Genera el informe del dia seleccionado")
        Me.BtnConsultar.UseVisualStyleBackColor = True
        '
        'BtnMes
        '
        Me.BtnMes.Location = New System.Drawing.Point(238, 4)
        Me.BtnMes.Name = "BtnMes"
        Me.BtnMes.Size = New System.Drawing.Size(75, 23)
        Me.BtnMes.TabIndex = 7
        Me.BtnMes.Text = "Ventas Mes"
        Me.ToolTip1.SetToolTip(Me.BtnMes, "Genera el informe del Mes hasta el dia seleccionado")
        Me.BtnMes.UseVisualStyleBackColor = True
        '
        'BtnExportar
        '
        Me.BtnExportar.Location = New System.Drawing.Point(319, 4)
        Me.BtnExportar.Name = "BtnExportar"
        Me.BtnExportar.Size = New System.Drawing.Size(75, 23)
        Me.BtnExportar.TabIndex = 8
        Me.BtnExportar.Text = "Exportar"
        Me.ToolTip1.SetToolTip(Me.BtnExportar, "Exportar el informe a Excel")
        Me.BtnExportar.UseVisualStyleBackColor = True
        '
        'BtnSucursales
        '
        Me.BtnSucursales.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSucursales.Location = New System.Drawing.Point(789, 4)
        Me.BtnSucursales.Name = "BtnSucursales"
        Me.BtnSucursales.Size = New System.Drawing.Size(68, 23)
        Me.BtnSucursales.TabIndex = 9
        Me.BtnSucursales.Text = "Sucursales"
        Me.ToolTip1.SetToolTip(Me.BtnSucursales, "Establece el orden en que aparecen las sucursales")
        Me.BtnSucursales.UseVisualStyleBackColor = True
        '
        'BtnCuadreDia
        '
        Me.BtnCuadreDia.Location = New System.Drawing.Point(400, 5)
        Me.BtnCuadreDia.Name = "BtnCuadreDia"
        Me.BtnCuadreDia.Size = New System.Drawing.Size(75, 23)
        Me.BtnCuadreDia.TabIndex = 10
        Me.BtnCuadreDia.Text = "Cuadre Dia"
        Me.ToolTip1.SetToolTip(Me.BtnCuadreDia, "Genera el informe de Cuadre de Cajas del dia seleccionado")
        Me.BtnCuadreDia.UseVisualStyleBackColor = True
        '
        'BtnCuadreMes
        '
        Me.BtnCuadreMes.Location = New System.Drawing.Point(481, 5)
        Me.BtnCuadreMes.Name = "BtnCuadreMes"
        Me.BtnCuadreMes.Size = New System.Drawing.Size(75, 23)
        Me.BtnCuadreMes.TabIndex = 12
        Me.BtnCuadreMes.Text = "Cuadre Mes"
        Me.ToolTip1.SetToolTip(Me.BtnCuadreMes, "Genera el informe de Cuadre de Cajas del Mes seleccionado")
        Me.BtnCuadreMes.UseVisualStyleBackColor = True
        '
        'BtnDocSinFirmar
        '
        Me.BtnDocSinFirmar.Location = New System.Drawing.Point(562, 5)
        Me.BtnDocSinFirmar.Name = "BtnDocSinFirmar"
        Me.BtnDocSinFirmar.Size = New System.Drawing.Size(96, 23)
        Me.BtnDocSinFirmar.TabIndex = 13
        Me.BtnDocSinFirmar.Text = "Doc.Sin Firmar"
        Me.ToolTip1.SetToolTip(Me.BtnDocSinFirmar, "Lista los documentos sin firma electrónica")
        Me.BtnDocSinFirmar.UseVisualStyleBackColor = True
        '
        'BtnDocNoElectronicos
        '
        Me.BtnDocNoElectronicos.Location = New System.Drawing.Point(664, 5)
        Me.BtnDocNoElectronicos.Name = "BtnDocNoElectronicos"
        Me.BtnDocNoElectronicos.Size = New System.Drawing.Size(96, 23)
        Me.BtnDocNoElectronicos.TabIndex = 15
        Me.BtnDocNoElectronicos.Text = "Doc.No Elect."
        Me.ToolTip1.SetToolTip(Me.BtnDocNoElectronicos, "Lista los documentos con folio de SII guardado como no electrónico")
        Me.BtnDocNoElectronicos.UseVisualStyleBackColor = True
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.ValorPago, Me.AsigDia, Me.AsigCtaCte, Me.Anticipos, Me.Vueltos, Me.ChequesaFecha, Me.PagosDP})
        Me.DataGridView2.Location = New System.Drawing.Point(12, 50)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(845, 320)
        Me.DataGridView2.TabIndex = 11
        Me.DataGridView2.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Sucursal"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 200
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn2.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 70
        '
        'ValorPago
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N0"
        DataGridViewCellStyle9.NullValue = "0"
        Me.ValorPago.DefaultCellStyle = DataGridViewCellStyle9
        Me.ValorPago.HeaderText = "Valor Pago"
        Me.ValorPago.Name = "ValorPago"
        Me.ValorPago.ReadOnly = True
        '
        'AsigDia
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N0"
        DataGridViewCellStyle6.NullValue = "0"
        Me.AsigDia.DefaultCellStyle = DataGridViewCellStyle6
        Me.AsigDia.HeaderText = "Asig.Dia"
        Me.AsigDia.Name = "AsigDia"
        Me.AsigDia.ReadOnly = True
        '
        'AsigCtaCte
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N0"
        DataGridViewCellStyle2.NullValue = "0"
        Me.AsigCtaCte.DefaultCellStyle = DataGridViewCellStyle2
        Me.AsigCtaCte.HeaderText = "Asig.CtaCte"
        Me.AsigCtaCte.Name = "AsigCtaCte"
        Me.AsigCtaCte.ReadOnly = True
        '
        'Anticipos
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N0"
        DataGridViewCellStyle3.NullValue = "0"
        Me.Anticipos.DefaultCellStyle = DataGridViewCellStyle3
        Me.Anticipos.HeaderText = "Anticipos"
        Me.Anticipos.Name = "Anticipos"
        '
        'Vueltos
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N0"
        DataGridViewCellStyle4.NullValue = "0"
        Me.Vueltos.DefaultCellStyle = DataGridViewCellStyle4
        Me.Vueltos.HeaderText = "Vueltos"
        Me.Vueltos.Name = "Vueltos"
        Me.Vueltos.ReadOnly = True
        '
        'ChequesaFecha
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N0"
        DataGridViewCellStyle5.NullValue = "0"
        Me.ChequesaFecha.DefaultCellStyle = DataGridViewCellStyle5
        Me.ChequesaFecha.HeaderText = "Cheques a Fecha"
        Me.ChequesaFecha.Name = "ChequesaFecha"
        Me.ChequesaFecha.ReadOnly = True
        '
        'PagosDP
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N0"
        DataGridViewCellStyle13.NullValue = "0"
        Me.PagosDP.DefaultCellStyle = DataGridViewCellStyle13
        Me.PagosDP.HeaderText = "Pagos a DP"
        Me.PagosDP.Name = "PagosDP"
        Me.PagosDP.ReadOnly = True
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        Me.DataGridView3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SucursalDocSF, Me.TipoDocSF, Me.NumeroDocSF, Me.EmisionDocSF, Me.EstadoDocSF})
        Me.DataGridView3.Location = New System.Drawing.Point(12, 50)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(845, 320)
        Me.DataGridView3.TabIndex = 14
        Me.DataGridView3.Visible = False
        '
        'SucursalDocSF
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.SucursalDocSF.DefaultCellStyle = DataGridViewCellStyle11
        Me.SucursalDocSF.HeaderText = "Sucursal"
        Me.SucursalDocSF.Name = "SucursalDocSF"
        Me.SucursalDocSF.ReadOnly = True
        '
        'TipoDocSF
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.TipoDocSF.DefaultCellStyle = DataGridViewCellStyle10
        Me.TipoDocSF.HeaderText = "Tipo"
        Me.TipoDocSF.Name = "TipoDocSF"
        Me.TipoDocSF.ReadOnly = True
        Me.TipoDocSF.Width = 70
        '
        'NumeroDocSF
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N0"
        DataGridViewCellStyle12.NullValue = "0"
        Me.NumeroDocSF.DefaultCellStyle = DataGridViewCellStyle12
        Me.NumeroDocSF.HeaderText = "Número"
        Me.NumeroDocSF.Name = "NumeroDocSF"
        Me.NumeroDocSF.ReadOnly = True
        '
        'EmisionDocSF
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EmisionDocSF.DefaultCellStyle = DataGridViewCellStyle7
        Me.EmisionDocSF.HeaderText = "Emision"
        Me.EmisionDocSF.Name = "EmisionDocSF"
        Me.EmisionDocSF.ReadOnly = True
        '
        'EstadoDocSF
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EstadoDocSF.DefaultCellStyle = DataGridViewCellStyle8
        Me.EstadoDocSF.HeaderText = "Estado"
        Me.EstadoDocSF.Name = "EstadoDocSF"
        Me.EstadoDocSF.ReadOnly = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(869, 382)
        Me.Controls.Add(Me.BtnDocNoElectronicos)
        Me.Controls.Add(Me.DataGridView3)
        Me.Controls.Add(Me.BtnDocSinFirmar)
        Me.Controls.Add(Me.BtnCuadreMes)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.BtnCuadreDia)
        Me.Controls.Add(Me.BtnSucursales)
        Me.Controls.Add(Me.BtnExportar)
        Me.Controls.Add(Me.BtnMes)
        Me.Controls.Add(Me.BtnConsultar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cierre Diario de Cajas"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnConsultar As System.Windows.Forms.Button
    Friend WithEvents Sucursal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TipoDocumento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CantDocumentos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MontoNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MontoIva As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MontoTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnMes As System.Windows.Forms.Button
    Friend WithEvents BtnExportar As System.Windows.Forms.Button
    Friend WithEvents BtnSucursales As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BtnCuadreDia As System.Windows.Forms.Button
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnCuadreMes As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValorPago As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AsigDia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AsigCtaCte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Anticipos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Vueltos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChequesaFecha As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PagosDP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnDocSinFirmar As System.Windows.Forms.Button
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents SucursalDocSF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TipoDocSF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumeroDocSF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EmisionDocSF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EstadoDocSF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnDocNoElectronicos As System.Windows.Forms.Button
End Class
