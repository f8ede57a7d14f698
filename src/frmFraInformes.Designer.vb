<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraInformes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.chkFamNotText = New System.Windows.Forms.CheckBox()
        Me.txtFamilias = New System.Windows.Forms.TextBox()
        Me.btnListFamilias = New System.Windows.Forms.Button()
        Me.chkFamilias = New System.Windows.Forms.CheckBox()
        Me.txtNumFraFin = New System.Windows.Forms.TextBox()
        Me.txtNumFraIni = New System.Windows.Forms.TextBox()
        Me.txtProductos = New System.Windows.Forms.TextBox()
        Me.btnListProductos = New System.Windows.Forms.Button()
        Me.chkProductos = New System.Windows.Forms.CheckBox()
        Me.btnMostrar = New System.Windows.Forms.Button()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechasFacturas = New System.Windows.Forms.CheckBox()
        Me.chkNumFacturas = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.dgvInformes = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipbtnListClientes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListFamilias = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListProductos = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlConfig.SuspendLayout()
        CType(Me.dgvInformes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlConfig
        '
        Me.pnlConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfig.Controls.Add(Me.chkFamNotText)
        Me.pnlConfig.Controls.Add(Me.txtFamilias)
        Me.pnlConfig.Controls.Add(Me.btnListFamilias)
        Me.pnlConfig.Controls.Add(Me.chkFamilias)
        Me.pnlConfig.Controls.Add(Me.txtNumFraFin)
        Me.pnlConfig.Controls.Add(Me.txtNumFraIni)
        Me.pnlConfig.Controls.Add(Me.txtProductos)
        Me.pnlConfig.Controls.Add(Me.btnListProductos)
        Me.pnlConfig.Controls.Add(Me.chkProductos)
        Me.pnlConfig.Controls.Add(Me.btnMostrar)
        Me.pnlConfig.Controls.Add(Me.txtFechaFin)
        Me.pnlConfig.Controls.Add(Me.txtFechaIni)
        Me.pnlConfig.Controls.Add(Me.chkFechasFacturas)
        Me.pnlConfig.Controls.Add(Me.chkNumFacturas)
        Me.pnlConfig.Controls.Add(Me.txtCliente)
        Me.pnlConfig.Controls.Add(Me.btnListClientes)
        Me.pnlConfig.Controls.Add(Me.chkCliente)
        Me.pnlConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 24)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 659)
        Me.pnlConfig.TabIndex = 0
        '
        'chkFamNotText
        '
        Me.chkFamNotText.AutoSize = True
        Me.chkFamNotText.Checked = True
        Me.chkFamNotText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFamNotText.Location = New System.Drawing.Point(14, 171)
        Me.chkFamNotText.Name = "chkFamNotText"
        Me.chkFamNotText.Size = New System.Drawing.Size(113, 17)
        Me.chkFamNotText.TabIndex = 6
        Me.chkFamNotText.Text = "Familias NO TEXT"
        Me.chkFamNotText.UseVisualStyleBackColor = True
        '
        'txtFamilias
        '
        Me.txtFamilias.Location = New System.Drawing.Point(14, 132)
        Me.txtFamilias.Name = "txtFamilias"
        Me.txtFamilias.Size = New System.Drawing.Size(164, 20)
        Me.txtFamilias.TabIndex = 5
        '
        'btnListFamilias
        '
        Me.btnListFamilias.Image = My.Resources.Resources.ListBox_241
        Me.btnListFamilias.Location = New System.Drawing.Point(146, 94)
        Me.btnListFamilias.Name = "btnListFamilias"
        Me.btnListFamilias.Size = New System.Drawing.Size(32, 32)
        Me.btnListFamilias.TabIndex = 4
        Me.btnListFamilias.UseVisualStyleBackColor = True
        '
        'chkFamilias
        '
        Me.chkFamilias.AutoSize = True
        Me.chkFamilias.Location = New System.Drawing.Point(14, 109)
        Me.chkFamilias.Name = "chkFamilias"
        Me.chkFamilias.Size = New System.Drawing.Size(63, 17)
        Me.chkFamilias.TabIndex = 3
        Me.chkFamilias.Text = "Familias"
        Me.chkFamilias.UseVisualStyleBackColor = True
        '
        'txtNumFraFin
        '
        Me.txtNumFraFin.Location = New System.Drawing.Point(14, 341)
        Me.txtNumFraFin.Name = "txtNumFraFin"
        Me.txtNumFraFin.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraFin.TabIndex = 12
        '
        'txtNumFraIni
        '
        Me.txtNumFraIni.Location = New System.Drawing.Point(14, 304)
        Me.txtNumFraIni.Name = "txtNumFraIni"
        Me.txtNumFraIni.Size = New System.Drawing.Size(164, 20)
        Me.txtNumFraIni.TabIndex = 11
        '
        'txtProductos
        '
        Me.txtProductos.Location = New System.Drawing.Point(14, 241)
        Me.txtProductos.Name = "txtProductos"
        Me.txtProductos.Size = New System.Drawing.Size(164, 20)
        Me.txtProductos.TabIndex = 9
        '
        'btnListProductos
        '
        Me.btnListProductos.Image = My.Resources.Resources.ListBox_241
        Me.btnListProductos.Location = New System.Drawing.Point(146, 203)
        Me.btnListProductos.Name = "btnListProductos"
        Me.btnListProductos.Size = New System.Drawing.Size(32, 32)
        Me.btnListProductos.TabIndex = 8
        Me.btnListProductos.UseVisualStyleBackColor = True
        '
        'chkProductos
        '
        Me.chkProductos.AutoSize = True
        Me.chkProductos.Location = New System.Drawing.Point(14, 218)
        Me.chkProductos.Name = "chkProductos"
        Me.chkProductos.Size = New System.Drawing.Size(74, 17)
        Me.chkProductos.TabIndex = 7
        Me.chkProductos.Text = "Productos"
        Me.chkProductos.UseVisualStyleBackColor = True
        '
        'btnMostrar
        '
        Me.btnMostrar.Location = New System.Drawing.Point(49, 484)
        Me.btnMostrar.Name = "btnMostrar"
        Me.btnMostrar.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrar.TabIndex = 16
        Me.btnMostrar.Text = "Mostrar"
        Me.btnMostrar.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(14, 445)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 15
        '
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(14, 408)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 14
        '
        'chkFechasFacturas
        '
        Me.chkFechasFacturas.AutoSize = True
        Me.chkFechasFacturas.Location = New System.Drawing.Point(14, 385)
        Me.chkFechasFacturas.Name = "chkFechasFacturas"
        Me.chkFechasFacturas.Size = New System.Drawing.Size(133, 17)
        Me.chkFechasFacturas.TabIndex = 13
        Me.chkFechasFacturas.Text = "Entre Fechas Facturas"
        Me.chkFechasFacturas.UseVisualStyleBackColor = True
        '
        'chkNumFacturas
        '
        Me.chkNumFacturas.AutoSize = True
        Me.chkNumFacturas.Location = New System.Drawing.Point(14, 281)
        Me.chkNumFacturas.Name = "chkNumFacturas"
        Me.chkNumFacturas.Size = New System.Drawing.Size(110, 17)
        Me.chkNumFacturas.TabIndex = 10
        Me.chkNumFacturas.Text = "Entre Nº Facturas"
        Me.chkNumFacturas.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(14, 69)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 2
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(146, 31)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 1
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(14, 46)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 0
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'dgvInformes
        '
        Me.dgvInformes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInformes.Location = New System.Drawing.Point(25, 94)
        Me.dgvInformes.Name = "dgvInformes"
        Me.dgvInformes.Size = New System.Drawing.Size(945, 475)
        Me.dgvInformes.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblImporte)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(25, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(945, 43)
        Me.Panel1.TabIndex = 3
        '
        'lblImporte
        '
        Me.lblImporte.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporte.Location = New System.Drawing.Point(558, -1)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Size = New System.Drawing.Size(345, 41)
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
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1234, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSalir
        '
        Me.mnuSalir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalirSalir})
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(41, 20)
        Me.mnuSalir.Text = "Salir"
        Me.mnuSalir.ToolTipText = "Salir"
        '
        'mnuSalirSalir
        '
        Me.mnuSalirSalir.Name = "mnuSalirSalir"
        Me.mnuSalirSalir.Size = New System.Drawing.Size(96, 22)
        Me.mnuSalirSalir.Text = "Salir"
        '
        'frmFraInformes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgvInformes)
        Me.Controls.Add(Me.pnlConfig)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmFraInformes"
        Me.Text = "Informes"
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        CType(Me.dgvInformes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlConfig As System.Windows.Forms.Panel
    Friend WithEvents txtProductos As System.Windows.Forms.TextBox
    Friend WithEvents btnListProductos As System.Windows.Forms.Button
    Friend WithEvents chkProductos As System.Windows.Forms.CheckBox
    Friend WithEvents btnMostrar As System.Windows.Forms.Button
    Friend WithEvents txtFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents chkFechasFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumFacturas As System.Windows.Forms.CheckBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents chkCliente As System.Windows.Forms.CheckBox
    Friend WithEvents txtNumFraFin As System.Windows.Forms.TextBox
    Friend WithEvents txtNumFraIni As System.Windows.Forms.TextBox
    Friend WithEvents dgvInformes As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFamilias As System.Windows.Forms.TextBox
    Friend WithEvents btnListFamilias As System.Windows.Forms.Button
    Friend WithEvents chkFamilias As System.Windows.Forms.CheckBox
    Friend WithEvents chkFamNotText As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTipbtnListClientes As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnListFamilias As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnListProductos As System.Windows.Forms.ToolTip
End Class
