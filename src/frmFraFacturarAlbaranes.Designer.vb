<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraFacturarAlbaranes
    Inherits System.Windows.Forms.Form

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
        Me.txtNumAlbFin = New System.Windows.Forms.TextBox()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtNumAlbIni = New System.Windows.Forms.TextBox()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnMostrar = New System.Windows.Forms.Button()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.txtFechaFra = New System.Windows.Forms.TextBox()
        Me.cmbTipoFecha = New System.Windows.Forms.ComboBox()
        Me.txtNumFactura = New System.Windows.Forms.TextBox()
        Me.chkNumFactura = New System.Windows.Forms.CheckBox()
        Me.chkInsCampañas = New System.Windows.Forms.CheckBox()
        Me.chkAgruparClientes = New System.Windows.Forms.CheckBox()
        Me.btnFacturarAlbaranes = New System.Windows.Forms.Button()
        Me.chkNoFacturados = New System.Windows.Forms.CheckBox()
        Me.chkSelec = New System.Windows.Forms.CheckBox()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechasAlbaranes = New System.Windows.Forms.CheckBox()
        Me.chkNumAlbaranes = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvAlbaranes = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.dgvFacturas = New System.Windows.Forms.DataGridView()
        Me.ToolTipbtnListClientes = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlConfig.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvAlbaranes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtNumAlbFin
        '
        Me.txtNumAlbFin.Location = New System.Drawing.Point(14, 145)
        Me.txtNumAlbFin.Name = "txtNumAlbFin"
        Me.txtNumAlbFin.Size = New System.Drawing.Size(164, 20)
        Me.txtNumAlbFin.TabIndex = 5
        '
        'mnuSalirSalir
        '
        Me.mnuSalirSalir.Name = "mnuSalirSalir"
        Me.mnuSalirSalir.Size = New System.Drawing.Size(96, 22)
        Me.mnuSalirSalir.Text = "Salir"
        '
        'txtNumAlbIni
        '
        Me.txtNumAlbIni.Location = New System.Drawing.Point(14, 108)
        Me.txtNumAlbIni.Name = "txtNumAlbIni"
        Me.txtNumAlbIni.Size = New System.Drawing.Size(164, 20)
        Me.txtNumAlbIni.TabIndex = 4
        '
        'mnuSalir
        '
        Me.mnuSalir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalirSalir})
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(41, 20)
        Me.mnuSalir.Text = "Salir"
        Me.mnuSalir.ToolTipText = "Salir"
        '
        'btnMostrar
        '
        Me.btnMostrar.Location = New System.Drawing.Point(53, 342)
        Me.btnMostrar.Name = "btnMostrar"
        Me.btnMostrar.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrar.TabIndex = 11
        Me.btnMostrar.Text = "Mostrar"
        Me.btnMostrar.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(14, 242)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 8
        '
        'pnlConfig
        '
        Me.pnlConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfig.Controls.Add(Me.txtFechaFra)
        Me.pnlConfig.Controls.Add(Me.cmbTipoFecha)
        Me.pnlConfig.Controls.Add(Me.txtNumFactura)
        Me.pnlConfig.Controls.Add(Me.chkNumFactura)
        Me.pnlConfig.Controls.Add(Me.chkInsCampañas)
        Me.pnlConfig.Controls.Add(Me.chkAgruparClientes)
        Me.pnlConfig.Controls.Add(Me.btnFacturarAlbaranes)
        Me.pnlConfig.Controls.Add(Me.chkNoFacturados)
        Me.pnlConfig.Controls.Add(Me.chkSelec)
        Me.pnlConfig.Controls.Add(Me.txtNumAlbFin)
        Me.pnlConfig.Controls.Add(Me.txtNumAlbIni)
        Me.pnlConfig.Controls.Add(Me.btnMostrar)
        Me.pnlConfig.Controls.Add(Me.txtFechaFin)
        Me.pnlConfig.Controls.Add(Me.txtFechaIni)
        Me.pnlConfig.Controls.Add(Me.chkFechasAlbaranes)
        Me.pnlConfig.Controls.Add(Me.chkNumAlbaranes)
        Me.pnlConfig.Controls.Add(Me.txtCliente)
        Me.pnlConfig.Controls.Add(Me.btnListClientes)
        Me.pnlConfig.Controls.Add(Me.chkCliente)
        Me.pnlConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 24)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 659)
        Me.pnlConfig.TabIndex = 0
        '
        'txtFechaFra
        '
        Me.txtFechaFra.Location = New System.Drawing.Point(14, 536)
        Me.txtFechaFra.Name = "txtFechaFra"
        Me.txtFechaFra.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFra.TabIndex = 17
        '
        'cmbTipoFecha
        '
        Me.cmbTipoFecha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoFecha.FormattingEnabled = True
        Me.cmbTipoFecha.Location = New System.Drawing.Point(14, 499)
        Me.cmbTipoFecha.Name = "cmbTipoFecha"
        Me.cmbTipoFecha.Size = New System.Drawing.Size(164, 21)
        Me.cmbTipoFecha.TabIndex = 16
        '
        'txtNumFactura
        '
        Me.txtNumFactura.Location = New System.Drawing.Point(14, 464)
        Me.txtNumFactura.Name = "txtNumFactura"
        Me.txtNumFactura.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFactura.TabIndex = 15
        '
        'chkNumFactura
        '
        Me.chkNumFactura.AutoSize = True
        Me.chkNumFactura.Location = New System.Drawing.Point(14, 441)
        Me.chkNumFactura.Name = "chkNumFactura"
        Me.chkNumFactura.Size = New System.Drawing.Size(92, 17)
        Me.chkNumFactura.TabIndex = 14
        Me.chkNumFactura.Text = "Nº de Factura"
        Me.chkNumFactura.UseVisualStyleBackColor = True
        '
        'chkInsCampañas
        '
        Me.chkInsCampañas.AutoSize = True
        Me.chkInsCampañas.Location = New System.Drawing.Point(14, 418)
        Me.chkInsCampañas.Name = "chkInsCampañas"
        Me.chkInsCampañas.Size = New System.Drawing.Size(114, 17)
        Me.chkInsCampañas.TabIndex = 13
        Me.chkInsCampañas.Text = "Insertar Campañas"
        Me.chkInsCampañas.UseVisualStyleBackColor = True
        '
        'chkAgruparClientes
        '
        Me.chkAgruparClientes.AutoSize = True
        Me.chkAgruparClientes.Checked = True
        Me.chkAgruparClientes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAgruparClientes.Location = New System.Drawing.Point(14, 395)
        Me.chkAgruparClientes.Name = "chkAgruparClientes"
        Me.chkAgruparClientes.Size = New System.Drawing.Size(121, 17)
        Me.chkAgruparClientes.TabIndex = 12
        Me.chkAgruparClientes.Text = "Agrupar por Clientes"
        Me.chkAgruparClientes.UseVisualStyleBackColor = True
        '
        'btnFacturarAlbaranes
        '
        Me.btnFacturarAlbaranes.Location = New System.Drawing.Point(24, 562)
        Me.btnFacturarAlbaranes.Name = "btnFacturarAlbaranes"
        Me.btnFacturarAlbaranes.Size = New System.Drawing.Size(139, 23)
        Me.btnFacturarAlbaranes.TabIndex = 18
        Me.btnFacturarAlbaranes.Text = "Facturar Albaranes"
        Me.btnFacturarAlbaranes.UseVisualStyleBackColor = True
        '
        'chkNoFacturados
        '
        Me.chkNoFacturados.AutoSize = True
        Me.chkNoFacturados.Checked = True
        Me.chkNoFacturados.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoFacturados.Location = New System.Drawing.Point(14, 309)
        Me.chkNoFacturados.Name = "chkNoFacturados"
        Me.chkNoFacturados.Size = New System.Drawing.Size(96, 17)
        Me.chkNoFacturados.TabIndex = 10
        Me.chkNoFacturados.Text = "No Facturados"
        Me.chkNoFacturados.UseVisualStyleBackColor = True
        '
        'chkSelec
        '
        Me.chkSelec.AutoSize = True
        Me.chkSelec.Location = New System.Drawing.Point(14, 277)
        Me.chkSelec.Name = "chkSelec"
        Me.chkSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkSelec.TabIndex = 9
        Me.chkSelec.Text = "Seleccionados"
        Me.chkSelec.UseVisualStyleBackColor = True
        '
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(14, 205)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 7
        '
        'chkFechasAlbaranes
        '
        Me.chkFechasAlbaranes.AutoSize = True
        Me.chkFechasAlbaranes.Location = New System.Drawing.Point(14, 182)
        Me.chkFechasAlbaranes.Name = "chkFechasAlbaranes"
        Me.chkFechasAlbaranes.Size = New System.Drawing.Size(139, 17)
        Me.chkFechasAlbaranes.TabIndex = 6
        Me.chkFechasAlbaranes.Text = "Entre Fechas Albaranes"
        Me.chkFechasAlbaranes.UseVisualStyleBackColor = True
        '
        'chkNumAlbaranes
        '
        Me.chkNumAlbaranes.AutoSize = True
        Me.chkNumAlbaranes.Location = New System.Drawing.Point(14, 85)
        Me.chkNumAlbaranes.Name = "chkNumAlbaranes"
        Me.chkNumAlbaranes.Size = New System.Drawing.Size(116, 17)
        Me.chkNumAlbaranes.TabIndex = 3
        Me.chkNumAlbaranes.Text = "Entre Nº Albaranes"
        Me.chkNumAlbaranes.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(14, 49)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 2
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(146, 11)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 1
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(14, 26)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 0
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblImporte)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(25, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 43)
        Me.Panel1.TabIndex = 9
        '
        'lblImporte
        '
        Me.lblImporte.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporte.Location = New System.Drawing.Point(455, -1)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Size = New System.Drawing.Size(335, 41)
        Me.lblImporte.TabIndex = 1
        Me.lblImporte.Text = "0,00"
        Me.lblImporte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 41)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Importe Total (Neto)  :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvAlbaranes
        '
        Me.dgvAlbaranes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAlbaranes.Location = New System.Drawing.Point(25, 94)
        Me.dgvAlbaranes.Name = "dgvAlbaranes"
        Me.dgvAlbaranes.Size = New System.Drawing.Size(838, 321)
        Me.dgvAlbaranes.TabIndex = 1
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1234, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'dgvFacturas
        '
        Me.dgvFacturas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFacturas.Location = New System.Drawing.Point(25, 444)
        Me.dgvFacturas.Name = "dgvFacturas"
        Me.dgvFacturas.Size = New System.Drawing.Size(838, 200)
        Me.dgvFacturas.TabIndex = 2
        '
        'frmFraFacturarAlbaranes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.dgvFacturas)
        Me.Controls.Add(Me.pnlConfig)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgvAlbaranes)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "frmFraFacturarAlbaranes"
        Me.Text = "Facturar Albaranes"
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvAlbaranes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgvFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNumAlbFin As System.Windows.Forms.TextBox
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNumAlbIni As System.Windows.Forms.TextBox
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMostrar As System.Windows.Forms.Button
    Friend WithEvents txtFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents pnlConfig As System.Windows.Forms.Panel
    Friend WithEvents txtFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents chkFechasAlbaranes As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumAlbaranes As System.Windows.Forms.CheckBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents chkCliente As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvAlbaranes As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents chkSelec As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoFacturados As System.Windows.Forms.CheckBox
    Friend WithEvents dgvFacturas As System.Windows.Forms.DataGridView
    Friend WithEvents btnFacturarAlbaranes As System.Windows.Forms.Button
    Friend WithEvents chkAgruparClientes As System.Windows.Forms.CheckBox
    Friend WithEvents chkInsCampañas As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTipbtnListClientes As System.Windows.Forms.ToolTip
    Friend WithEvents cmbTipoFecha As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumFactura As System.Windows.Forms.TextBox
    Friend WithEvents chkNumFactura As System.Windows.Forms.CheckBox
    Friend WithEvents txtFechaFra As System.Windows.Forms.TextBox
End Class
