<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraRecibos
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
        Me.dgvRecibos = New System.Windows.Forms.DataGridView()
        Me.pnlRecibo = New System.Windows.Forms.Panel()
        Me.lblEstRec = New System.Windows.Forms.Label()
        Me.rEmpDireccion = New System.Windows.Forms.Label()
        Me.rEmpNombre = New System.Windows.Forms.Label()
        Me.rEmpNIF = New System.Windows.Forms.Label()
        Me.rCliDireccion = New System.Windows.Forms.TextBox()
        Me.rCliNombre = New System.Windows.Forms.TextBox()
        Me.rCliNIF = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rIBAN = New System.Windows.Forms.TextBox()
        Me.rBIC = New System.Windows.Forms.TextBox()
        Me.rBanco = New System.Windows.Forms.TextBox()
        Me.rVto = New System.Windows.Forms.TextBox()
        Me.rFecha = New System.Windows.Forms.TextBox()
        Me.rImporte = New System.Windows.Forms.TextBox()
        Me.rLugar = New System.Windows.Forms.TextBox()
        Me.rTPlazo = New System.Windows.Forms.TextBox()
        Me.rNPlazo = New System.Windows.Forms.TextBox()
        Me.rNumero = New System.Windows.Forms.TextBox()
        Me.pnlConfig = New System.Windows.Forms.Panel()
        Me.txtFactura = New System.Windows.Forms.TextBox()
        Me.btnListFacturas = New System.Windows.Forms.Button()
        Me.chkFactura = New System.Windows.Forms.CheckBox()
        Me.btnListInsEstado = New System.Windows.Forms.Button()
        Me.txtInsEstado = New System.Windows.Forms.TextBox()
        Me.chkInsEstado = New System.Windows.Forms.CheckBox()
        Me.txtInsFechaVto = New System.Windows.Forms.TextBox()
        Me.chkInsFechaVto = New System.Windows.Forms.CheckBox()
        Me.btnMostrar = New System.Windows.Forms.Button()
        Me.chkImpresos = New System.Windows.Forms.CheckBox()
        Me.chkSelec = New System.Windows.Forms.CheckBox()
        Me.txtEstado = New System.Windows.Forms.TextBox()
        Me.btnListEstado = New System.Windows.Forms.Button()
        Me.chkEstado = New System.Windows.Forms.CheckBox()
        Me.txtFechaFin = New System.Windows.Forms.TextBox()
        Me.txtFechaIni = New System.Windows.Forms.TextBox()
        Me.chkFechaVto = New System.Windows.Forms.CheckBox()
        Me.chkFechaEmision = New System.Windows.Forms.CheckBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.chkCliente = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuRecibo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNuevo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGuardarRecibo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminarRecibo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEliminarSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImprimir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpRecibo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuImpListado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpRemesa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImpRemesaCta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSalirSalir = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuRecNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecGrabar = New System.Windows.Forms.ToolStripButton()
        Me.mnuRecEliminar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRecListCliente = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ToolTipbtnListFacturas = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListClientes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListEstado = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListInsEstado = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        CType(Me.dgvRecibos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRecibo.SuspendLayout()
        Me.pnlConfig.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvRecibos
        '
        Me.dgvRecibos.AllowUserToAddRows = False
        Me.dgvRecibos.AllowUserToDeleteRows = False
        Me.dgvRecibos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRecibos.Location = New System.Drawing.Point(23, 77)
        Me.dgvRecibos.Name = "dgvRecibos"
        Me.dgvRecibos.ReadOnly = True
        Me.dgvRecibos.Size = New System.Drawing.Size(870, 259)
        Me.dgvRecibos.TabIndex = 0
        '
        'pnlRecibo
        '
        Me.pnlRecibo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlRecibo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRecibo.Controls.Add(Me.Label9)
        Me.pnlRecibo.Controls.Add(Me.lblEstRec)
        Me.pnlRecibo.Controls.Add(Me.rEmpDireccion)
        Me.pnlRecibo.Controls.Add(Me.rEmpNombre)
        Me.pnlRecibo.Controls.Add(Me.rEmpNIF)
        Me.pnlRecibo.Controls.Add(Me.rCliDireccion)
        Me.pnlRecibo.Controls.Add(Me.rCliNombre)
        Me.pnlRecibo.Controls.Add(Me.rCliNIF)
        Me.pnlRecibo.Controls.Add(Me.Label7)
        Me.pnlRecibo.Controls.Add(Me.Label6)
        Me.pnlRecibo.Controls.Add(Me.Label5)
        Me.pnlRecibo.Controls.Add(Me.Label4)
        Me.pnlRecibo.Controls.Add(Me.Label3)
        Me.pnlRecibo.Controls.Add(Me.Label2)
        Me.pnlRecibo.Controls.Add(Me.Label1)
        Me.pnlRecibo.Controls.Add(Me.rIBAN)
        Me.pnlRecibo.Controls.Add(Me.rBIC)
        Me.pnlRecibo.Controls.Add(Me.rBanco)
        Me.pnlRecibo.Controls.Add(Me.rVto)
        Me.pnlRecibo.Controls.Add(Me.rFecha)
        Me.pnlRecibo.Controls.Add(Me.rImporte)
        Me.pnlRecibo.Controls.Add(Me.rLugar)
        Me.pnlRecibo.Controls.Add(Me.rTPlazo)
        Me.pnlRecibo.Controls.Add(Me.rNPlazo)
        Me.pnlRecibo.Controls.Add(Me.rNumero)
        Me.pnlRecibo.Location = New System.Drawing.Point(23, 350)
        Me.pnlRecibo.Name = "pnlRecibo"
        Me.pnlRecibo.Size = New System.Drawing.Size(682, 279)
        Me.pnlRecibo.TabIndex = 2
        '
        'lblEstRec
        '
        Me.lblEstRec.AutoSize = True
        Me.lblEstRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstRec.ForeColor = System.Drawing.Color.Blue
        Me.lblEstRec.Location = New System.Drawing.Point(515, 108)
        Me.lblEstRec.Name = "lblEstRec"
        Me.lblEstRec.Size = New System.Drawing.Size(118, 25)
        Me.lblEstRec.TabIndex = 25
        Me.lblEstRec.Text = "Pendiente"
        '
        'rEmpDireccion
        '
        Me.rEmpDireccion.Location = New System.Drawing.Point(352, 239)
        Me.rEmpDireccion.Name = "rEmpDireccion"
        Me.rEmpDireccion.Size = New System.Drawing.Size(227, 13)
        Me.rEmpDireccion.TabIndex = 24
        Me.rEmpDireccion.Text = "Direccion"
        '
        'rEmpNombre
        '
        Me.rEmpNombre.Location = New System.Drawing.Point(352, 213)
        Me.rEmpNombre.Name = "rEmpNombre"
        Me.rEmpNombre.Size = New System.Drawing.Size(227, 13)
        Me.rEmpNombre.TabIndex = 23
        Me.rEmpNombre.Text = "Nombre"
        '
        'rEmpNIF
        '
        Me.rEmpNIF.Location = New System.Drawing.Point(352, 185)
        Me.rEmpNIF.Name = "rEmpNIF"
        Me.rEmpNIF.Size = New System.Drawing.Size(123, 15)
        Me.rEmpNIF.TabIndex = 22
        Me.rEmpNIF.Text = "NIF"
        '
        'rCliDireccion
        '
        Me.rCliDireccion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rCliDireccion.Location = New System.Drawing.Point(16, 232)
        Me.rCliDireccion.Name = "rCliDireccion"
        Me.rCliDireccion.Size = New System.Drawing.Size(242, 13)
        Me.rCliDireccion.TabIndex = 21
        '
        'rCliNombre
        '
        Me.rCliNombre.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rCliNombre.Location = New System.Drawing.Point(16, 206)
        Me.rCliNombre.Name = "rCliNombre"
        Me.rCliNombre.Size = New System.Drawing.Size(242, 13)
        Me.rCliNombre.TabIndex = 20
        '
        'rCliNIF
        '
        Me.rCliNIF.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rCliNIF.Location = New System.Drawing.Point(16, 180)
        Me.rCliNIF.Name = "rCliNIF"
        Me.rCliNIF.Size = New System.Drawing.Size(100, 13)
        Me.rCliNIF.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 127)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "BIC"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Banco"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(362, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Fecha de Vencimiento"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(13, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Fecha de Libramiento"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(502, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Importe"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(254, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 14)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Lugar"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(13, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Factura Numero"
        '
        'rIBAN
        '
        Me.rIBAN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rIBAN.Location = New System.Drawing.Point(104, 145)
        Me.rIBAN.Name = "rIBAN"
        Me.rIBAN.Size = New System.Drawing.Size(371, 13)
        Me.rIBAN.TabIndex = 9
        '
        'rBIC
        '
        Me.rBIC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rBIC.Location = New System.Drawing.Point(104, 120)
        Me.rBIC.Name = "rBIC"
        Me.rBIC.Size = New System.Drawing.Size(154, 13)
        Me.rBIC.TabIndex = 8
        '
        'rBanco
        '
        Me.rBanco.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rBanco.Location = New System.Drawing.Point(104, 94)
        Me.rBanco.Name = "rBanco"
        Me.rBanco.Size = New System.Drawing.Size(372, 13)
        Me.rBanco.TabIndex = 7
        '
        'rVto
        '
        Me.rVto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rVto.Location = New System.Drawing.Point(472, 56)
        Me.rVto.Name = "rVto"
        Me.rVto.Size = New System.Drawing.Size(100, 13)
        Me.rVto.TabIndex = 6
        '
        'rFecha
        '
        Me.rFecha.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rFecha.Location = New System.Drawing.Point(145, 56)
        Me.rFecha.Name = "rFecha"
        Me.rFecha.Size = New System.Drawing.Size(100, 13)
        Me.rFecha.TabIndex = 5
        '
        'rImporte
        '
        Me.rImporte.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rImporte.Location = New System.Drawing.Point(520, 16)
        Me.rImporte.Name = "rImporte"
        Me.rImporte.Size = New System.Drawing.Size(130, 13)
        Me.rImporte.TabIndex = 4
        Me.rImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLugar
        '
        Me.rLugar.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rLugar.Location = New System.Drawing.Point(257, 16)
        Me.rLugar.Name = "rLugar"
        Me.rLugar.Size = New System.Drawing.Size(182, 13)
        Me.rLugar.TabIndex = 3
        '
        'rTPlazo
        '
        Me.rTPlazo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rTPlazo.Location = New System.Drawing.Point(191, 16)
        Me.rTPlazo.Name = "rTPlazo"
        Me.rTPlazo.Size = New System.Drawing.Size(36, 13)
        Me.rTPlazo.TabIndex = 2
        '
        'rNPlazo
        '
        Me.rNPlazo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rNPlazo.Location = New System.Drawing.Point(135, 16)
        Me.rNPlazo.Name = "rNPlazo"
        Me.rNPlazo.Size = New System.Drawing.Size(36, 13)
        Me.rNPlazo.TabIndex = 1
        '
        'rNumero
        '
        Me.rNumero.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rNumero.Location = New System.Drawing.Point(16, 16)
        Me.rNumero.Name = "rNumero"
        Me.rNumero.Size = New System.Drawing.Size(100, 13)
        Me.rNumero.TabIndex = 0
        '
        'pnlConfig
        '
        Me.pnlConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConfig.Controls.Add(Me.txtFactura)
        Me.pnlConfig.Controls.Add(Me.btnListFacturas)
        Me.pnlConfig.Controls.Add(Me.chkFactura)
        Me.pnlConfig.Controls.Add(Me.btnListInsEstado)
        Me.pnlConfig.Controls.Add(Me.txtInsEstado)
        Me.pnlConfig.Controls.Add(Me.chkInsEstado)
        Me.pnlConfig.Controls.Add(Me.txtInsFechaVto)
        Me.pnlConfig.Controls.Add(Me.chkInsFechaVto)
        Me.pnlConfig.Controls.Add(Me.btnMostrar)
        Me.pnlConfig.Controls.Add(Me.chkImpresos)
        Me.pnlConfig.Controls.Add(Me.chkSelec)
        Me.pnlConfig.Controls.Add(Me.txtEstado)
        Me.pnlConfig.Controls.Add(Me.btnListEstado)
        Me.pnlConfig.Controls.Add(Me.chkEstado)
        Me.pnlConfig.Controls.Add(Me.txtFechaFin)
        Me.pnlConfig.Controls.Add(Me.txtFechaIni)
        Me.pnlConfig.Controls.Add(Me.chkFechaVto)
        Me.pnlConfig.Controls.Add(Me.chkFechaEmision)
        Me.pnlConfig.Controls.Add(Me.txtCliente)
        Me.pnlConfig.Controls.Add(Me.btnListClientes)
        Me.pnlConfig.Controls.Add(Me.chkCliente)
        Me.pnlConfig.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfig.Location = New System.Drawing.Point(1041, 24)
        Me.pnlConfig.Name = "pnlConfig"
        Me.pnlConfig.Size = New System.Drawing.Size(193, 659)
        Me.pnlConfig.TabIndex = 1
        '
        'txtFactura
        '
        Me.txtFactura.Location = New System.Drawing.Point(16, 42)
        Me.txtFactura.Name = "txtFactura"
        Me.txtFactura.Size = New System.Drawing.Size(164, 20)
        Me.txtFactura.TabIndex = 2
        '
        'btnListFacturas
        '
        Me.btnListFacturas.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.btnListFacturas.Location = New System.Drawing.Point(148, 4)
        Me.btnListFacturas.Name = "btnListFacturas"
        Me.btnListFacturas.Size = New System.Drawing.Size(32, 32)
        Me.btnListFacturas.TabIndex = 1
        Me.btnListFacturas.UseVisualStyleBackColor = True
        '
        'chkFactura
        '
        Me.chkFactura.AutoSize = True
        Me.chkFactura.Location = New System.Drawing.Point(16, 19)
        Me.chkFactura.Name = "chkFactura"
        Me.chkFactura.Size = New System.Drawing.Size(62, 17)
        Me.chkFactura.TabIndex = 0
        Me.chkFactura.Text = "Factura"
        Me.chkFactura.UseVisualStyleBackColor = True
        '
        'btnListInsEstado
        '
        Me.btnListInsEstado.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.btnListInsEstado.Location = New System.Drawing.Point(148, 475)
        Me.btnListInsEstado.Name = "btnListInsEstado"
        Me.btnListInsEstado.Size = New System.Drawing.Size(32, 32)
        Me.btnListInsEstado.TabIndex = 19
        Me.btnListInsEstado.UseVisualStyleBackColor = True
        '
        'txtInsEstado
        '
        Me.txtInsEstado.Location = New System.Drawing.Point(16, 510)
        Me.txtInsEstado.Name = "txtInsEstado"
        Me.txtInsEstado.Size = New System.Drawing.Size(164, 20)
        Me.txtInsEstado.TabIndex = 20
        '
        'chkInsEstado
        '
        Me.chkInsEstado.AutoSize = True
        Me.chkInsEstado.Location = New System.Drawing.Point(16, 487)
        Me.chkInsEstado.Name = "chkInsEstado"
        Me.chkInsEstado.Size = New System.Drawing.Size(97, 17)
        Me.chkInsEstado.TabIndex = 18
        Me.chkInsEstado.Text = "Insertar Estado"
        Me.chkInsEstado.UseVisualStyleBackColor = True
        '
        'txtInsFechaVto
        '
        Me.txtInsFechaVto.Location = New System.Drawing.Point(16, 450)
        Me.txtInsFechaVto.Name = "txtInsFechaVto"
        Me.txtInsFechaVto.Size = New System.Drawing.Size(164, 20)
        Me.txtInsFechaVto.TabIndex = 17
        '
        'chkInsFechaVto
        '
        Me.chkInsFechaVto.AutoSize = True
        Me.chkInsFechaVto.Location = New System.Drawing.Point(16, 427)
        Me.chkInsFechaVto.Name = "chkInsFechaVto"
        Me.chkInsFechaVto.Size = New System.Drawing.Size(155, 17)
        Me.chkInsFechaVto.TabIndex = 16
        Me.chkInsFechaVto.Text = "Insertar Fecha Vencimiento"
        Me.chkInsFechaVto.UseVisualStyleBackColor = True
        '
        'btnMostrar
        '
        Me.btnMostrar.Location = New System.Drawing.Point(37, 368)
        Me.btnMostrar.Name = "btnMostrar"
        Me.btnMostrar.Size = New System.Drawing.Size(75, 23)
        Me.btnMostrar.TabIndex = 15
        Me.btnMostrar.Text = "Mostrar"
        Me.btnMostrar.UseVisualStyleBackColor = True
        '
        'chkImpresos
        '
        Me.chkImpresos.AutoSize = True
        Me.chkImpresos.Location = New System.Drawing.Point(16, 345)
        Me.chkImpresos.Name = "chkImpresos"
        Me.chkImpresos.Size = New System.Drawing.Size(68, 17)
        Me.chkImpresos.TabIndex = 14
        Me.chkImpresos.Text = "Impresos"
        Me.chkImpresos.UseVisualStyleBackColor = True
        '
        'chkSelec
        '
        Me.chkSelec.AutoSize = True
        Me.chkSelec.Location = New System.Drawing.Point(16, 319)
        Me.chkSelec.Name = "chkSelec"
        Me.chkSelec.Size = New System.Drawing.Size(96, 17)
        Me.chkSelec.TabIndex = 13
        Me.chkSelec.Text = "Seleccionados"
        Me.chkSelec.UseVisualStyleBackColor = True
        '
        'txtEstado
        '
        Me.txtEstado.Location = New System.Drawing.Point(16, 284)
        Me.txtEstado.Name = "txtEstado"
        Me.txtEstado.Size = New System.Drawing.Size(164, 20)
        Me.txtEstado.TabIndex = 12
        '
        'btnListEstado
        '
        Me.btnListEstado.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.btnListEstado.Location = New System.Drawing.Point(147, 246)
        Me.btnListEstado.Name = "btnListEstado"
        Me.btnListEstado.Size = New System.Drawing.Size(32, 32)
        Me.btnListEstado.TabIndex = 11
        Me.btnListEstado.UseVisualStyleBackColor = True
        '
        'chkEstado
        '
        Me.chkEstado.AutoSize = True
        Me.chkEstado.Location = New System.Drawing.Point(16, 261)
        Me.chkEstado.Name = "chkEstado"
        Me.chkEstado.Size = New System.Drawing.Size(59, 17)
        Me.chkEstado.TabIndex = 10
        Me.chkEstado.Text = "Estado"
        Me.chkEstado.UseVisualStyleBackColor = True
        '
        'txtFechaFin
        '
        Me.txtFechaFin.Location = New System.Drawing.Point(16, 220)
        Me.txtFechaFin.Name = "txtFechaFin"
        Me.txtFechaFin.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaFin.TabIndex = 9
        '
        'txtFechaIni
        '
        Me.txtFechaIni.Location = New System.Drawing.Point(16, 194)
        Me.txtFechaIni.Name = "txtFechaIni"
        Me.txtFechaIni.Size = New System.Drawing.Size(164, 20)
        Me.txtFechaIni.TabIndex = 8
        '
        'chkFechaVto
        '
        Me.chkFechaVto.AutoSize = True
        Me.chkFechaVto.Location = New System.Drawing.Point(16, 171)
        Me.chkFechaVto.Name = "chkFechaVto"
        Me.chkFechaVto.Size = New System.Drawing.Size(132, 17)
        Me.chkFechaVto.TabIndex = 7
        Me.chkFechaVto.Text = "Fecha de Vencimiento"
        Me.chkFechaVto.UseVisualStyleBackColor = True
        '
        'chkFechaEmision
        '
        Me.chkFechaEmision.AutoSize = True
        Me.chkFechaEmision.Location = New System.Drawing.Point(16, 148)
        Me.chkFechaEmision.Name = "chkFechaEmision"
        Me.chkFechaEmision.Size = New System.Drawing.Size(110, 17)
        Me.chkFechaEmision.TabIndex = 6
        Me.chkFechaEmision.Text = "Fecha de Emision"
        Me.chkFechaEmision.UseVisualStyleBackColor = True
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(16, 110)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(164, 20)
        Me.txtCliente.TabIndex = 5
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(148, 72)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 4
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'chkCliente
        '
        Me.chkCliente.AutoSize = True
        Me.chkCliente.Location = New System.Drawing.Point(16, 87)
        Me.chkCliente.Name = "chkCliente"
        Me.chkCliente.Size = New System.Drawing.Size(58, 17)
        Me.chkCliente.TabIndex = 3
        Me.chkCliente.Text = "Cliente"
        Me.chkCliente.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecibo, Me.mnuImprimir, Me.mnuSalir})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1234, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuRecibo
        '
        Me.mnuRecibo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNuevo, Me.mnuGuardarRecibo, Me.mnuEliminarRecibo, Me.mnuEliminarSel})
        Me.mnuRecibo.Name = "mnuRecibo"
        Me.mnuRecibo.Size = New System.Drawing.Size(55, 20)
        Me.mnuRecibo.Text = "Recibo"
        '
        'mnuNuevo
        '
        Me.mnuNuevo.Name = "mnuNuevo"
        Me.mnuNuevo.Size = New System.Drawing.Size(170, 22)
        Me.mnuNuevo.Text = "Nuevo"
        Me.mnuNuevo.ToolTipText = "Crear un Nuevo Recibo."
        Me.mnuNuevo.Visible = False
        '
        'mnuGuardarRecibo
        '
        Me.mnuGuardarRecibo.Name = "mnuGuardarRecibo"
        Me.mnuGuardarRecibo.Size = New System.Drawing.Size(170, 22)
        Me.mnuGuardarRecibo.Text = "Guardar"
        Me.mnuGuardarRecibo.ToolTipText = "Guardar los Datos del Recibo."
        Me.mnuGuardarRecibo.Visible = False
        '
        'mnuEliminarRecibo
        '
        Me.mnuEliminarRecibo.Name = "mnuEliminarRecibo"
        Me.mnuEliminarRecibo.Size = New System.Drawing.Size(170, 22)
        Me.mnuEliminarRecibo.Text = "Eliminar Recibo"
        Me.mnuEliminarRecibo.ToolTipText = "Eliminar el Recibo seleccionado."
        '
        'mnuEliminarSel
        '
        Me.mnuEliminarSel.Name = "mnuEliminarSel"
        Me.mnuEliminarSel.Size = New System.Drawing.Size(170, 22)
        Me.mnuEliminarSel.Text = "Eliminar Seleccion"
        Me.mnuEliminarSel.ToolTipText = "Eliminar los Recibos seleccionados."
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImpRecibo, Me.mnuImpSel, Me.ToolStripSeparator2, Me.mnuImpListado, Me.mnuImpRemesa, Me.mnuImpRemesaCta})
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(65, 20)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'mnuImpRecibo
        '
        Me.mnuImpRecibo.Name = "mnuImpRecibo"
        Me.mnuImpRecibo.Size = New System.Drawing.Size(138, 22)
        Me.mnuImpRecibo.Text = "Imp Recibo"
        Me.mnuImpRecibo.ToolTipText = "Imprimir el Recibo seleccionado."
        '
        'mnuImpSel
        '
        Me.mnuImpSel.Name = "mnuImpSel"
        Me.mnuImpSel.Size = New System.Drawing.Size(138, 22)
        Me.mnuImpSel.Text = "Imprimir Sel"
        Me.mnuImpSel.ToolTipText = "Imprimir todos los Recibos seleccionados."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(135, 6)
        '
        'mnuImpListado
        '
        Me.mnuImpListado.Name = "mnuImpListado"
        Me.mnuImpListado.Size = New System.Drawing.Size(138, 22)
        Me.mnuImpListado.Text = "Listado"
        Me.mnuImpListado.ToolTipText = "Imprimir Listado de los Recibos."
        '
        'mnuImpRemesa
        '
        Me.mnuImpRemesa.Name = "mnuImpRemesa"
        Me.mnuImpRemesa.Size = New System.Drawing.Size(138, 22)
        Me.mnuImpRemesa.Text = "Remesa"
        Me.mnuImpRemesa.ToolTipText = "Imprimir Remesa de Recibos."
        '
        'mnuImpRemesaCta
        '
        Me.mnuImpRemesaCta.Name = "mnuImpRemesaCta"
        Me.mnuImpRemesaCta.Size = New System.Drawing.Size(138, 22)
        Me.mnuImpRemesaCta.Text = "Remesa Cta"
        Me.mnuImpRemesaCta.ToolTipText = "Imprimir Remesa de Recibos con los digitos de la Cuenta Bancaria."
        '
        'mnuSalir
        '
        Me.mnuSalir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSalirSalir})
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(41, 20)
        Me.mnuSalir.Text = "Salir"
        '
        'mnuSalirSalir
        '
        Me.mnuSalirSalir.Name = "mnuSalirSalir"
        Me.mnuSalirSalir.Size = New System.Drawing.Size(96, 22)
        Me.mnuSalirSalir.Text = "Salir"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecNuevo, Me.mnuRecGrabar, Me.mnuRecEliminar, Me.ToolStripSeparator1, Me.mnuRecListCliente})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(775, 370)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(29, 66)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuRecNuevo
        '
        Me.mnuRecNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecNuevo.Image = Global.WindowsApplication1.My.Resources.Resources.nuevoN_24t
        Me.mnuRecNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecNuevo.Name = "mnuRecNuevo"
        Me.mnuRecNuevo.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecNuevo.Text = "Nuevo"
        Me.mnuRecNuevo.ToolTipText = "Nuevo"
        Me.mnuRecNuevo.Visible = False
        '
        'mnuRecGrabar
        '
        Me.mnuRecGrabar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecGrabar.Image = Global.WindowsApplication1.My.Resources.Resources.grabarN_24t
        Me.mnuRecGrabar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecGrabar.Name = "mnuRecGrabar"
        Me.mnuRecGrabar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecGrabar.Text = "Grabar"
        Me.mnuRecGrabar.Visible = False
        '
        'mnuRecEliminar
        '
        Me.mnuRecEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecEliminar.Image = Global.WindowsApplication1.My.Resources.Resources.eliminarN_24t
        Me.mnuRecEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecEliminar.Name = "mnuRecEliminar"
        Me.mnuRecEliminar.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecEliminar.Text = "Eliminar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(27, 6)
        '
        'mnuRecListCliente
        '
        Me.mnuRecListCliente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuRecListCliente.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.mnuRecListCliente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuRecListCliente.Name = "mnuRecListCliente"
        Me.mnuRecListCliente.Size = New System.Drawing.Size(27, 26)
        Me.mnuRecListCliente.Text = "Listado de Clientes"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblImporte)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Location = New System.Drawing.Point(23, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(870, 44)
        Me.Panel1.TabIndex = 5
        '
        'lblImporte
        '
        Me.lblImporte.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporte.Location = New System.Drawing.Point(460, 0)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Size = New System.Drawing.Size(335, 41)
        Me.lblImporte.TabIndex = 1
        Me.lblImporte.Text = "0,00"
        Me.lblImporte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(21, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(335, 41)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Importe Total  :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 149)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(32, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "IBAN"
        '
        'frmFraRecibos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 683)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnlConfig)
        Me.Controls.Add(Me.pnlRecibo)
        Me.Controls.Add(Me.dgvRecibos)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmFraRecibos"
        Me.Text = "Recibos"
        CType(Me.dgvRecibos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRecibo.ResumeLayout(False)
        Me.pnlRecibo.PerformLayout()
        Me.pnlConfig.ResumeLayout(False)
        Me.pnlConfig.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvRecibos As System.Windows.Forms.DataGridView
    Friend WithEvents pnlRecibo As System.Windows.Forms.Panel
    Friend WithEvents rEmpDireccion As System.Windows.Forms.Label
    Friend WithEvents rEmpNombre As System.Windows.Forms.Label
    Friend WithEvents rEmpNIF As System.Windows.Forms.Label
    Friend WithEvents rCliDireccion As System.Windows.Forms.TextBox
    Friend WithEvents rCliNombre As System.Windows.Forms.TextBox
    Friend WithEvents rCliNIF As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rIBAN As System.Windows.Forms.TextBox
    Friend WithEvents rBIC As System.Windows.Forms.TextBox
    Friend WithEvents rBanco As System.Windows.Forms.TextBox
    Friend WithEvents rVto As System.Windows.Forms.TextBox
    Friend WithEvents rFecha As System.Windows.Forms.TextBox
    Friend WithEvents rImporte As System.Windows.Forms.TextBox
    Friend WithEvents rLugar As System.Windows.Forms.TextBox
    Friend WithEvents rTPlazo As System.Windows.Forms.TextBox
    Friend WithEvents rNPlazo As System.Windows.Forms.TextBox
    Friend WithEvents rNumero As System.Windows.Forms.TextBox
    Friend WithEvents pnlConfig As System.Windows.Forms.Panel
    Friend WithEvents chkCliente As System.Windows.Forms.CheckBox
    Friend WithEvents btnMostrar As System.Windows.Forms.Button
    Friend WithEvents chkImpresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelec As System.Windows.Forms.CheckBox
    Friend WithEvents txtEstado As System.Windows.Forms.TextBox
    Friend WithEvents btnListEstado As System.Windows.Forms.Button
    Friend WithEvents chkEstado As System.Windows.Forms.CheckBox
    Friend WithEvents txtFechaFin As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaIni As System.Windows.Forms.TextBox
    Friend WithEvents chkFechaVto As System.Windows.Forms.CheckBox
    Friend WithEvents chkFechaEmision As System.Windows.Forms.CheckBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents btnListClientes As System.Windows.Forms.Button
    Friend WithEvents txtInsFechaVto As System.Windows.Forms.TextBox
    Friend WithEvents chkInsFechaVto As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuRecibo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGuardarRecibo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImprimir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpRecibo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSalirSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkInsEstado As System.Windows.Forms.CheckBox
    Friend WithEvents btnListInsEstado As System.Windows.Forms.Button
    Friend WithEvents txtInsEstado As System.Windows.Forms.TextBox
    Friend WithEvents lblEstRec As System.Windows.Forms.Label
    Friend WithEvents txtFactura As System.Windows.Forms.TextBox
    Friend WithEvents btnListFacturas As System.Windows.Forms.Button
    Friend WithEvents chkFactura As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuRecNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRecGrabar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRecEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRecListCliente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuNuevo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliminarRecibo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEliminarSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImpListado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpRemesa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpRemesaCta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolTipbtnListFacturas As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnListClientes As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnListEstado As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnListInsEstado As System.Windows.Forms.ToolTip
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
