Partial Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblNumAlb = New System.Windows.Forms.Label()
        Me.btnFechaFra = New System.Windows.Forms.Button()
        Me.txtFechaFra = New System.Windows.Forms.TextBox()
        Me.txtNumFra = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnListClientes = New System.Windows.Forms.Button()
        Me.txtCliNIF = New System.Windows.Forms.TextBox()
        Me.txtCliDireccion = New System.Windows.Forms.TextBox()
        Me.txtCliNombre = New System.Windows.Forms.TextBox()
        Me.txtCliCodigo = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.dgvDetalles = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIBAN = New System.Windows.Forms.TextBox()
        Me.txtBIC = New System.Windows.Forms.TextBox()
        Me.txtBanco = New System.Windows.Forms.TextBox()
        Me.txtFP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvVtos = New System.Windows.Forms.DataGridView()
        Me.dgvIvas = New System.Windows.Forms.DataGridView()
        Me.btnListFP = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtObservFacturaImp = New System.Windows.Forms.TextBox()
        Me.txtObservAlbaranImp = New System.Windows.Forms.TextBox()
        Me.txtObservAlbaranInt = New System.Windows.Forms.TextBox()
        Me.txtObservCliente = New System.Windows.Forms.TextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblBaseImponible = New System.Windows.Forms.Label()
        Me.lblIva = New System.Windows.Forms.Label()
        Me.lblTotalFra = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblNumFactura = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolTipbtnFechaFra = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListClientes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipbtnListFP = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaInicio = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAnterior = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaUltimo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAbrir = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevoU = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevoD = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaImprimir = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAceptar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetAdd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetIns = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarTodo = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetEliminarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetMovArriba = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetMovAbajo = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetListProd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetListCampañas = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetProcCampañas = New System.Windows.Forms.ToolStripButton()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvVtos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblNumAlb)
        Me.Panel1.Controls.Add(Me.btnFechaFra)
        Me.Panel1.Controls.Add(Me.txtFechaFra)
        Me.Panel1.Controls.Add(Me.txtNumFra)
        Me.Panel1.Location = New System.Drawing.Point(12, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(122, 162)
        Me.Panel1.TabIndex = 0
        '
        'lblNumAlb
        '
        Me.lblNumAlb.AutoSize = True
        Me.lblNumAlb.Location = New System.Drawing.Point(18, 15)
        Me.lblNumAlb.Name = "lblNumAlb"
        Me.lblNumAlb.Size = New System.Drawing.Size(58, 13)
        Me.lblNumAlb.TabIndex = 3
        Me.lblNumAlb.Text = "Albaran Nº"
        '
        'btnFechaFra
        '
        Me.btnFechaFra.Location = New System.Drawing.Point(10, 86)
        Me.btnFechaFra.Name = "btnFechaFra"
        Me.btnFechaFra.Size = New System.Drawing.Size(95, 23)
        Me.btnFechaFra.TabIndex = 2
        Me.btnFechaFra.Text = "Fecha Alb"
        Me.btnFechaFra.UseVisualStyleBackColor = True
        '
        'txtFechaFra
        '
        Me.txtFechaFra.Location = New System.Drawing.Point(10, 128)
        Me.txtFechaFra.Name = "txtFechaFra"
        Me.txtFechaFra.Size = New System.Drawing.Size(100, 20)
        Me.txtFechaFra.TabIndex = 1
        '
        'txtNumFra
        '
        Me.txtNumFra.Location = New System.Drawing.Point(10, 44)
        Me.txtNumFra.Name = "txtNumFra"
        Me.txtNumFra.Size = New System.Drawing.Size(100, 20)
        Me.txtNumFra.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnListClientes)
        Me.Panel2.Controls.Add(Me.txtCliNIF)
        Me.Panel2.Controls.Add(Me.txtCliDireccion)
        Me.Panel2.Controls.Add(Me.txtCliNombre)
        Me.Panel2.Controls.Add(Me.txtCliCodigo)
        Me.Panel2.Location = New System.Drawing.Point(176, 32)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(361, 162)
        Me.Panel2.TabIndex = 1
        '
        'btnListClientes
        '
        Me.btnListClientes.Image = My.Resources.Resources.ListBox_241
        Me.btnListClientes.Location = New System.Drawing.Point(288, 5)
        Me.btnListClientes.Name = "btnListClientes"
        Me.btnListClientes.Size = New System.Drawing.Size(32, 32)
        Me.btnListClientes.TabIndex = 4
        Me.btnListClientes.UseVisualStyleBackColor = True
        '
        'txtCliNIF
        '
        Me.txtCliNIF.Location = New System.Drawing.Point(15, 96)
        Me.txtCliNIF.Name = "txtCliNIF"
        Me.txtCliNIF.ReadOnly = True
        Me.txtCliNIF.Size = New System.Drawing.Size(100, 20)
        Me.txtCliNIF.TabIndex = 3
        '
        'txtCliDireccion
        '
        Me.txtCliDireccion.Location = New System.Drawing.Point(15, 70)
        Me.txtCliDireccion.Name = "txtCliDireccion"
        Me.txtCliDireccion.ReadOnly = True
        Me.txtCliDireccion.Size = New System.Drawing.Size(305, 20)
        Me.txtCliDireccion.TabIndex = 2
        '
        'txtCliNombre
        '
        Me.txtCliNombre.Location = New System.Drawing.Point(15, 44)
        Me.txtCliNombre.Name = "txtCliNombre"
        Me.txtCliNombre.ReadOnly = True
        Me.txtCliNombre.Size = New System.Drawing.Size(305, 20)
        Me.txtCliNombre.TabIndex = 1
        '
        'txtCliCodigo
        '
        Me.txtCliCodigo.Location = New System.Drawing.Point(15, 18)
        Me.txtCliCodigo.Name = "txtCliCodigo"
        Me.txtCliCodigo.ReadOnly = True
        Me.txtCliCodigo.Size = New System.Drawing.Size(100, 20)
        Me.txtCliCodigo.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 210)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(977, 345)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ToolStrip2)
        Me.TabPage1.Controls.Add(Me.dgvDetalles)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(969, 319)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Detalles"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripSeparator4, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripSeparator5, Me.ToolStripButton8, Me.ToolStripSeparator6, Me.ToolStripButton9, Me.ToolStripButton10})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(907, 5)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(29, 310)
        Me.ToolStrip2.TabIndex = 2
        Me.ToolStrip2.TabStop = True
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.gAddt
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton1.Text = "Añadir Fila"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.gInst
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton2.Text = "Insertar Fila"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.gRowCleart
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton3.Text = "Borrar Fila"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.gCleart
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton4.Text = "Borrar Todo"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = My.Resources.Resources.gDeletet
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton5.Text = "Eliminar Fila"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(27, 6)
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = My.Resources.Resources.gMovArribat
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton6.Text = "Mover Arriba"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = My.Resources.Resources.gMovAbajot
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton7.Text = "Mover Abajo"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(27, 6)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = My.Resources.Resources.ListBox_241
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton8.Text = "Listado Productos"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(27, 6)
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = My.Resources.Resources.ListBox_241
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton9.Text = "Listado de Campañas"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = My.Resources.Resources.asterisco2
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButton10.Text = "Añadir Campañas Activas"
        '
        'dgvDetalles
        '
        Me.dgvDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetalles.Location = New System.Drawing.Point(17, 21)
        Me.dgvDetalles.Name = "dgvDetalles"
        Me.dgvDetalles.Size = New System.Drawing.Size(870, 271)
        Me.dgvDetalles.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.txtIBAN)
        Me.TabPage2.Controls.Add(Me.txtBIC)
        Me.TabPage2.Controls.Add(Me.txtBanco)
        Me.TabPage2.Controls.Add(Me.txtFP)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.dgvVtos)
        Me.TabPage2.Controls.Add(Me.dgvIvas)
        Me.TabPage2.Controls.Add(Me.btnListFP)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(969, 319)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Iva - Vtos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(501, 201)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Forma de Pago :"
        '
        'txtIBAN
        '
        Me.txtIBAN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIBAN.Location = New System.Drawing.Point(591, 285)
        Me.txtIBAN.Name = "txtIBAN"
        Me.txtIBAN.ReadOnly = True
        Me.txtIBAN.Size = New System.Drawing.Size(324, 20)
        Me.txtIBAN.TabIndex = 7
        '
        'txtBIC
        '
        Me.txtBIC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBIC.Location = New System.Drawing.Point(499, 285)
        Me.txtBIC.Name = "txtBIC"
        Me.txtBIC.ReadOnly = True
        Me.txtBIC.Size = New System.Drawing.Size(86, 20)
        Me.txtBIC.TabIndex = 6
        '
        'txtBanco
        '
        Me.txtBanco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBanco.Location = New System.Drawing.Point(499, 259)
        Me.txtBanco.Name = "txtBanco"
        Me.txtBanco.ReadOnly = True
        Me.txtBanco.Size = New System.Drawing.Size(248, 20)
        Me.txtBanco.TabIndex = 5
        '
        'txtFP
        '
        Me.txtFP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFP.Location = New System.Drawing.Point(499, 233)
        Me.txtFP.Name = "txtFP"
        Me.txtFP.ReadOnly = True
        Me.txtFP.Size = New System.Drawing.Size(166, 20)
        Me.txtFP.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(40, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Iva :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(495, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Vencimientos :"
        '
        'dgvVtos
        '
        Me.dgvVtos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvVtos.Location = New System.Drawing.Point(499, 47)
        Me.dgvVtos.Name = "dgvVtos"
        Me.dgvVtos.Size = New System.Drawing.Size(322, 141)
        Me.dgvVtos.TabIndex = 1
        '
        'dgvIvas
        '
        Me.dgvIvas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvIvas.Location = New System.Drawing.Point(34, 47)
        Me.dgvIvas.Name = "dgvIvas"
        Me.dgvIvas.Size = New System.Drawing.Size(420, 142)
        Me.dgvIvas.TabIndex = 0
        '
        'btnListFP
        '
        Me.btnListFP.Image = My.Resources.Resources.ListBox_241
        Me.btnListFP.Location = New System.Drawing.Point(779, 221)
        Me.btnListFP.Name = "btnListFP"
        Me.btnListFP.Size = New System.Drawing.Size(32, 32)
        Me.btnListFP.TabIndex = 10
        Me.btnListFP.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.txtObservFacturaImp)
        Me.TabPage3.Controls.Add(Me.txtObservAlbaranImp)
        Me.TabPage3.Controls.Add(Me.txtObservAlbaranInt)
        Me.TabPage3.Controls.Add(Me.txtObservCliente)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(969, 319)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Observaciones"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(448, 182)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(196, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Observaciones a Imprimir en la Factura :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 182)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(181, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Observaciones Internas del Albaran :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(448, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(196, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Observaciones a Imprimir en el Albaran :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(177, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Observaciones Internas del Cliente :"
        '
        'txtObservFacturaImp
        '
        Me.txtObservFacturaImp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservFacturaImp.Location = New System.Drawing.Point(451, 209)
        Me.txtObservFacturaImp.Multiline = True
        Me.txtObservFacturaImp.Name = "txtObservFacturaImp"
        Me.txtObservFacturaImp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservFacturaImp.Size = New System.Drawing.Size(412, 76)
        Me.txtObservFacturaImp.TabIndex = 4
        '
        'txtObservAlbaranImp
        '
        Me.txtObservAlbaranImp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservAlbaranImp.Location = New System.Drawing.Point(449, 82)
        Me.txtObservAlbaranImp.Multiline = True
        Me.txtObservAlbaranImp.Name = "txtObservAlbaranImp"
        Me.txtObservAlbaranImp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservAlbaranImp.Size = New System.Drawing.Size(412, 76)
        Me.txtObservAlbaranImp.TabIndex = 3
        '
        'txtObservAlbaranInt
        '
        Me.txtObservAlbaranInt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservAlbaranInt.Location = New System.Drawing.Point(18, 209)
        Me.txtObservAlbaranInt.Multiline = True
        Me.txtObservAlbaranInt.Name = "txtObservAlbaranInt"
        Me.txtObservAlbaranInt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservAlbaranInt.Size = New System.Drawing.Size(412, 76)
        Me.txtObservAlbaranInt.TabIndex = 1
        '
        'txtObservCliente
        '
        Me.txtObservCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObservCliente.Location = New System.Drawing.Point(18, 82)
        Me.txtObservCliente.Multiline = True
        Me.txtObservCliente.Name = "txtObservCliente"
        Me.txtObservCliente.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservCliente.Size = New System.Drawing.Size(412, 76)
        Me.txtObservCliente.TabIndex = 0
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(27, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(27, 6)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(27, 6)
        '
        'lblBaseImponible
        '
        Me.lblBaseImponible.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBaseImponible.Location = New System.Drawing.Point(366, 579)
        Me.lblBaseImponible.Name = "lblBaseImponible"
        Me.lblBaseImponible.Size = New System.Drawing.Size(100, 23)
        Me.lblBaseImponible.TabIndex = 10
        Me.lblBaseImponible.Text = "0"
        Me.lblBaseImponible.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblIva
        '
        Me.lblIva.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIva.Location = New System.Drawing.Point(501, 579)
        Me.lblIva.Name = "lblIva"
        Me.lblIva.Size = New System.Drawing.Size(100, 23)
        Me.lblIva.TabIndex = 11
        Me.lblIva.Text = "0"
        Me.lblIva.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalFra
        '
        Me.lblTotalFra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotalFra.Location = New System.Drawing.Point(635, 579)
        Me.lblTotalFra.Name = "lblTotalFra"
        Me.lblTotalFra.Size = New System.Drawing.Size(100, 23)
        Me.lblTotalFra.TabIndex = 12
        Me.lblTotalFra.Text = "0"
        Me.lblTotalFra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblNumFactura)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Location = New System.Drawing.Point(585, 145)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(269, 49)
        Me.Panel3.TabIndex = 13
        '
        'lblNumFactura
        '
        Me.lblNumFactura.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNumFactura.Location = New System.Drawing.Point(108, 18)
        Me.lblNumFactura.Name = "lblNumFactura"
        Me.lblNumFactura.Size = New System.Drawing.Size(117, 15)
        Me.lblNumFactura.TabIndex = 1
        Me.lblNumFactura.Text = "No Facturado"
        Me.lblNumFactura.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Factura Nº"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripButton20, Me.ToolStripButton21, Me.ToolStripButton22, Me.ToolStripButton11, Me.ToolStripButton23})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1041, 29)
        Me.ToolStrip1.TabIndex = 18
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton15.Image = My.Resources.Resources.abrirN_24t
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton15.Text = "Abrir"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton16.Image = My.Resources.Resources.nuevoN_24t
        Me.ToolStripButton16.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton16.Text = "Nuevo"
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton18.Image = My.Resources.Resources.nuevoD_N_24t
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton18.Text = "Nuevo cDatos"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton19.Image = My.Resources.Resources.grabarN_24t
        Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton19.Text = "Guardar"
        '
        'ToolStripButton20
        '
        Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton20.Image = My.Resources.Resources.eliminarN_24t
        Me.ToolStripButton20.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton20.Name = "ToolStripButton20"
        Me.ToolStripButton20.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton20.Text = "Eliminar"
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton21.Image = My.Resources.Resources.Print_24t
        Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton21.Name = "ToolStripButton21"
        Me.ToolStripButton21.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton21.Text = "Imprimir"
        Me.ToolStripButton21.ToolTipText = "Imprimir"
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton22.Image = My.Resources.Resources.Albaran_Añadir
        Me.ToolStripButton22.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton22.Name = "ToolStripButton22"
        Me.ToolStripButton22.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton22.Text = "FacturarAlbaran"
        Me.ToolStripButton22.ToolTipText = "Facturar Albaran"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = My.Resources.Resources.Albaran_Quitar
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton11.Text = "AlbaranQuitar"
        Me.ToolStripButton11.ToolTipText = "Quitar Albaran de Factura"
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton23.Image = My.Resources.Resources.salirN_24t
        Me.ToolStripButton23.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton23.Name = "ToolStripButton23"
        Me.ToolStripButton23.Size = New System.Drawing.Size(28, 26)
        Me.ToolStripButton23.Text = "Salir"
        '
        'mnuFichaInicio
        '
        Me.mnuFichaInicio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaInicio.Image = My.Resources.Resources.b_dizq_24t
        Me.mnuFichaInicio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaInicio.Name = "mnuFichaInicio"
        Me.mnuFichaInicio.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaInicio.Text = "Inicio"
        '
        'mnuFichaAnterior
        '
        Me.mnuFichaAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAnterior.Image = My.Resources.Resources.b_izq_24t
        Me.mnuFichaAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAnterior.Name = "mnuFichaAnterior"
        Me.mnuFichaAnterior.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAnterior.Text = "Anterior"
        '
        'mnuFichaSiguiente
        '
        Me.mnuFichaSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSiguiente.Image = My.Resources.Resources.b_dch_24t
        Me.mnuFichaSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSiguiente.Name = "mnuFichaSiguiente"
        Me.mnuFichaSiguiente.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSiguiente.Text = "Siguiente"
        '
        'mnuFichaUltimo
        '
        Me.mnuFichaUltimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaUltimo.Image = My.Resources.Resources.b_ddch_24t
        Me.mnuFichaUltimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaUltimo.Name = "mnuFichaUltimo"
        Me.mnuFichaUltimo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaUltimo.Text = "Ultimo"
        '
        'mnuFichaAbrir
        '
        Me.mnuFichaAbrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAbrir.Image = My.Resources.Resources.abrirN_24t
        Me.mnuFichaAbrir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAbrir.Name = "mnuFichaAbrir"
        Me.mnuFichaAbrir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAbrir.Text = "Abrir"
        '
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
        '
        'mnuFichaNuevoU
        '
        Me.mnuFichaNuevoU.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevoU.Image = My.Resources.Resources.nuevoU_N_24t
        Me.mnuFichaNuevoU.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevoU.Name = "mnuFichaNuevoU"
        Me.mnuFichaNuevoU.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevoU.Text = "Nuevo cCliente"
        '
        'mnuFichaNuevoD
        '
        Me.mnuFichaNuevoD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevoD.Image = My.Resources.Resources.nuevoD_N_24t
        Me.mnuFichaNuevoD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevoD.Name = "mnuFichaNuevoD"
        Me.mnuFichaNuevoD.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevoD.Text = "Nuevo cDatos"
        '
        'mnuFichaGuardar
        '
        Me.mnuFichaGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaGuardar.Image = My.Resources.Resources.grabarN_24t
        Me.mnuFichaGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaGuardar.Name = "mnuFichaGuardar"
        Me.mnuFichaGuardar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaGuardar.Text = "Guardar"
        '
        'mnuFichaEliminar
        '
        Me.mnuFichaEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaEliminar.Image = My.Resources.Resources.eliminarN_24t
        Me.mnuFichaEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaEliminar.Name = "mnuFichaEliminar"
        Me.mnuFichaEliminar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaEliminar.Text = "Eliminar"
        '
        'mnuFichaImprimir
        '
        Me.mnuFichaImprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaImprimir.Image = My.Resources.Resources.Print_24t
        Me.mnuFichaImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaImprimir.Name = "mnuFichaImprimir"
        Me.mnuFichaImprimir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaImprimir.Text = "Imprimir"
        '
        'mnuFichaAceptar
        '
        Me.mnuFichaAceptar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAceptar.Image = My.Resources.Resources.Aceptar_24t
        Me.mnuFichaAceptar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAceptar.Name = "mnuFichaAceptar"
        Me.mnuFichaAceptar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAceptar.Text = "Aceptar"
        '
        'mnuFichaSalir
        '
        Me.mnuFichaSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSalir.Image = My.Resources.Resources.salirN_24t
        Me.mnuFichaSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSalir.Name = "mnuFichaSalir"
        Me.mnuFichaSalir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSalir.Text = "Salir"
        '
        'mnuDetAdd
        '
        Me.mnuDetAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetAdd.Image = My.Resources.Resources.gAddt
        Me.mnuDetAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetAdd.Name = "mnuDetAdd"
        Me.mnuDetAdd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetAdd.Text = "Añadir Fila"
        '
        'mnuDetIns
        '
        Me.mnuDetIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetIns.Image = My.Resources.Resources.gInst
        Me.mnuDetIns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetIns.Name = "mnuDetIns"
        Me.mnuDetIns.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetIns.Text = "Insertar Fila"
        '
        'mnuDetBorrarFila
        '
        Me.mnuDetBorrarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarFila.Image = My.Resources.Resources.gRowCleart
        Me.mnuDetBorrarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarFila.Name = "mnuDetBorrarFila"
        Me.mnuDetBorrarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarFila.Text = "Borrar Fila"
        '
        'mnuDetBorrarTodo
        '
        Me.mnuDetBorrarTodo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarTodo.Image = My.Resources.Resources.gCleart
        Me.mnuDetBorrarTodo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarTodo.Name = "mnuDetBorrarTodo"
        Me.mnuDetBorrarTodo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarTodo.Text = "Borrar Todo"
        '
        'mnuDetEliminarFila
        '
        Me.mnuDetEliminarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetEliminarFila.Image = My.Resources.Resources.gDeletet
        Me.mnuDetEliminarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetEliminarFila.Name = "mnuDetEliminarFila"
        Me.mnuDetEliminarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetEliminarFila.Text = "Eliminar Fila"
        '
        'mnuDetMovArriba
        '
        Me.mnuDetMovArriba.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovArriba.Image = My.Resources.Resources.gMovArribat
        Me.mnuDetMovArriba.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovArriba.Name = "mnuDetMovArriba"
        Me.mnuDetMovArriba.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovArriba.Text = "Mover Arriba"
        '
        'mnuDetMovAbajo
        '
        Me.mnuDetMovAbajo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovAbajo.Image = My.Resources.Resources.gMovAbajot
        Me.mnuDetMovAbajo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovAbajo.Name = "mnuDetMovAbajo"
        Me.mnuDetMovAbajo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovAbajo.Text = "Mover Abajo"
        '
        'mnuDetListProd
        '
        Me.mnuDetListProd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListProd.Image = My.Resources.Resources.ListBox_241
        Me.mnuDetListProd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListProd.Name = "mnuDetListProd"
        Me.mnuDetListProd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListProd.Text = "Listado Productos"
        '
        'mnuDetListCampañas
        '
        Me.mnuDetListCampañas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListCampañas.Image = My.Resources.Resources.ListBox_241
        Me.mnuDetListCampañas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListCampañas.Name = "mnuDetListCampañas"
        Me.mnuDetListCampañas.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListCampañas.Text = "Listado de Campañas"
        Me.mnuDetListCampañas.ToolTipText = "Listado de Campañas"
        '
        'mnuDetProcCampañas
        '
        Me.mnuDetProcCampañas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetProcCampañas.Image = My.Resources.Resources.asterisco2
        Me.mnuDetProcCampañas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetProcCampañas.Name = "mnuDetProcCampañas"
        Me.mnuDetProcCampañas.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetProcCampañas.Text = "Añadir Campañas Activas"
        '
        'frmFraAlbaran
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1041, 683)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblTotalFra)
        Me.Controls.Add(Me.lblIva)
        Me.Controls.Add(Me.lblBaseImponible)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmFraAlbaran"
        Me.Text = "Albaran"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvVtos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvIvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
