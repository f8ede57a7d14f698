<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraCampañas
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
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaUltimo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAceptar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAnterior = New System.Windows.Forms.ToolStripButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnDocBorrar = New System.Windows.Forms.Button()
        Me.btnDocAlbFra = New System.Windows.Forms.Button()
        Me.btnDocFactura = New System.Windows.Forms.Button()
        Me.btnDocAlbaran = New System.Windows.Forms.Button()
        Me.btnDocNinguno = New System.Windows.Forms.Button()
        Me.mnuFichaInicio = New System.Windows.Forms.ToolStripButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.mnuDetAdd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetIns = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarFila = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetBorrarTodo = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetEliminarFila = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetMovArriba = New System.Windows.Forms.ToolStripButton()
        Me.mnuDetMovAbajo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDetListProd = New System.Windows.Forms.ToolStripButton()
        Me.dgvDetalles = New System.Windows.Forms.DataGridView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.txtFicha = New System.Windows.Forms.TextBox()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvList
        '
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Location = New System.Drawing.Point(8, 30)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.Size = New System.Drawing.Size(646, 238)
        Me.dgvList.TabIndex = 0
        '
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = Global.WindowsApplication1.My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
        '
        'mnuFichaUltimo
        '
        Me.mnuFichaUltimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaUltimo.Image = Global.WindowsApplication1.My.Resources.Resources.b_ddch_24t
        Me.mnuFichaUltimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaUltimo.Name = "mnuFichaUltimo"
        Me.mnuFichaUltimo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaUltimo.Text = "Ultimo"
        '
        'mnuFichaSiguiente
        '
        Me.mnuFichaSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSiguiente.Image = Global.WindowsApplication1.My.Resources.Resources.b_dch_24t
        Me.mnuFichaSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSiguiente.Name = "mnuFichaSiguiente"
        Me.mnuFichaSiguiente.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSiguiente.Text = "Siguiente"
        '
        'mnuFichaAceptar
        '
        Me.mnuFichaAceptar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAceptar.Image = Global.WindowsApplication1.My.Resources.Resources.Aceptar_24t
        Me.mnuFichaAceptar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAceptar.Name = "mnuFichaAceptar"
        Me.mnuFichaAceptar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAceptar.Text = "Aceptar"
        '
        'mnuFichaEliminar
        '
        Me.mnuFichaEliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaEliminar.Image = Global.WindowsApplication1.My.Resources.Resources.eliminarN_24t
        Me.mnuFichaEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaEliminar.Name = "mnuFichaEliminar"
        Me.mnuFichaEliminar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaEliminar.Text = "Eliminar"
        '
        'mnuFichaGuardar
        '
        Me.mnuFichaGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaGuardar.Image = Global.WindowsApplication1.My.Resources.Resources.grabarN_24t
        Me.mnuFichaGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaGuardar.Name = "mnuFichaGuardar"
        Me.mnuFichaGuardar.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaGuardar.Text = "Guardar"
        '
        'mnuFichaAnterior
        '
        Me.mnuFichaAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaAnterior.Image = Global.WindowsApplication1.My.Resources.Resources.b_izq_24t
        Me.mnuFichaAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaAnterior.Name = "mnuFichaAnterior"
        Me.mnuFichaAnterior.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaAnterior.Text = "Anterior"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnDocBorrar)
        Me.TabPage1.Controls.Add(Me.btnDocAlbFra)
        Me.TabPage1.Controls.Add(Me.btnDocFactura)
        Me.TabPage1.Controls.Add(Me.btnDocAlbaran)
        Me.TabPage1.Controls.Add(Me.btnDocNinguno)
        Me.TabPage1.Controls.Add(Me.dgvList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(959, 290)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Campañas"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnDocBorrar
        '
        Me.btnDocBorrar.Location = New System.Drawing.Point(768, 213)
        Me.btnDocBorrar.Name = "btnDocBorrar"
        Me.btnDocBorrar.Size = New System.Drawing.Size(75, 23)
        Me.btnDocBorrar.TabIndex = 12
        Me.btnDocBorrar.Text = "Borrar"
        Me.btnDocBorrar.UseVisualStyleBackColor = True
        '
        'btnDocAlbFra
        '
        Me.btnDocAlbFra.Location = New System.Drawing.Point(768, 176)
        Me.btnDocAlbFra.Name = "btnDocAlbFra"
        Me.btnDocAlbFra.Size = New System.Drawing.Size(75, 23)
        Me.btnDocAlbFra.TabIndex = 11
        Me.btnDocAlbFra.Text = "Alb / Fra"
        Me.btnDocAlbFra.UseVisualStyleBackColor = True
        '
        'btnDocFactura
        '
        Me.btnDocFactura.Location = New System.Drawing.Point(768, 138)
        Me.btnDocFactura.Name = "btnDocFactura"
        Me.btnDocFactura.Size = New System.Drawing.Size(75, 23)
        Me.btnDocFactura.TabIndex = 10
        Me.btnDocFactura.Text = "Factura"
        Me.btnDocFactura.UseVisualStyleBackColor = True
        '
        'btnDocAlbaran
        '
        Me.btnDocAlbaran.Location = New System.Drawing.Point(768, 99)
        Me.btnDocAlbaran.Name = "btnDocAlbaran"
        Me.btnDocAlbaran.Size = New System.Drawing.Size(75, 23)
        Me.btnDocAlbaran.TabIndex = 9
        Me.btnDocAlbaran.Text = "Albaran"
        Me.btnDocAlbaran.UseVisualStyleBackColor = True
        '
        'btnDocNinguno
        '
        Me.btnDocNinguno.Location = New System.Drawing.Point(768, 60)
        Me.btnDocNinguno.Name = "btnDocNinguno"
        Me.btnDocNinguno.Size = New System.Drawing.Size(75, 23)
        Me.btnDocNinguno.TabIndex = 8
        Me.btnDocNinguno.Text = "Ninguno"
        Me.btnDocNinguno.UseVisualStyleBackColor = True
        '
        'mnuFichaInicio
        '
        Me.mnuFichaInicio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaInicio.Image = Global.WindowsApplication1.My.Resources.Resources.b_dizq_24t
        Me.mnuFichaInicio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaInicio.Name = "mnuFichaInicio"
        Me.mnuFichaInicio.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaInicio.Text = "Inicio"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ToolStrip2)
        Me.TabPage2.Controls.Add(Me.dgvDetalles)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(959, 290)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Conceptos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDetAdd, Me.mnuDetIns, Me.mnuDetBorrarFila, Me.mnuDetBorrarTodo, Me.mnuDetEliminarFila, Me.ToolStripSeparator1, Me.mnuDetMovArriba, Me.mnuDetMovAbajo, Me.ToolStripSeparator2, Me.mnuDetListProd})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(884, 16)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(29, 246)
        Me.ToolStrip2.TabIndex = 3
        Me.ToolStrip2.TabStop = True
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'mnuDetAdd
        '
        Me.mnuDetAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetAdd.Image = Global.WindowsApplication1.My.Resources.Resources.gAddt
        Me.mnuDetAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetAdd.Name = "mnuDetAdd"
        Me.mnuDetAdd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetAdd.Text = "Añadir Fila"
        '
        'mnuDetIns
        '
        Me.mnuDetIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetIns.Image = Global.WindowsApplication1.My.Resources.Resources.gInst
        Me.mnuDetIns.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetIns.Name = "mnuDetIns"
        Me.mnuDetIns.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetIns.Text = "Insertar Fila"
        '
        'mnuDetBorrarFila
        '
        Me.mnuDetBorrarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarFila.Image = Global.WindowsApplication1.My.Resources.Resources.gRowCleart
        Me.mnuDetBorrarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarFila.Name = "mnuDetBorrarFila"
        Me.mnuDetBorrarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarFila.Text = "Borrar Fila"
        '
        'mnuDetBorrarTodo
        '
        Me.mnuDetBorrarTodo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetBorrarTodo.Image = Global.WindowsApplication1.My.Resources.Resources.gCleart
        Me.mnuDetBorrarTodo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetBorrarTodo.Name = "mnuDetBorrarTodo"
        Me.mnuDetBorrarTodo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetBorrarTodo.Text = "Borrar Todo"
        '
        'mnuDetEliminarFila
        '
        Me.mnuDetEliminarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetEliminarFila.Image = Global.WindowsApplication1.My.Resources.Resources.gDeletet
        Me.mnuDetEliminarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetEliminarFila.Name = "mnuDetEliminarFila"
        Me.mnuDetEliminarFila.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetEliminarFila.Text = "Eliminar Fila"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetMovArriba
        '
        Me.mnuDetMovArriba.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovArriba.Image = Global.WindowsApplication1.My.Resources.Resources.gMovArribat
        Me.mnuDetMovArriba.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovArriba.Name = "mnuDetMovArriba"
        Me.mnuDetMovArriba.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovArriba.Text = "Mover Arriba"
        '
        'mnuDetMovAbajo
        '
        Me.mnuDetMovAbajo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetMovAbajo.Image = Global.WindowsApplication1.My.Resources.Resources.gMovAbajot
        Me.mnuDetMovAbajo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetMovAbajo.Name = "mnuDetMovAbajo"
        Me.mnuDetMovAbajo.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetMovAbajo.Text = "Mover Abajo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(27, 6)
        '
        'mnuDetListProd
        '
        Me.mnuDetListProd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDetListProd.Image = Global.WindowsApplication1.My.Resources.Resources.ListBox_241
        Me.mnuDetListProd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDetListProd.Name = "mnuDetListProd"
        Me.mnuDetListProd.Size = New System.Drawing.Size(27, 26)
        Me.mnuDetListProd.Text = "Listado Productos"
        '
        'dgvDetalles
        '
        Me.dgvDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetalles.Location = New System.Drawing.Point(8, 10)
        Me.dgvDetalles.Name = "dgvDetalles"
        Me.dgvDetalles.Size = New System.Drawing.Size(845, 271)
        Me.dgvDetalles.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl1.Location = New System.Drawing.Point(0, 65)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(967, 316)
        Me.TabControl1.TabIndex = 7
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaInicio, Me.mnuFichaAnterior, Me.mnuFichaSiguiente, Me.mnuFichaUltimo, Me.mnuFichaNuevo, Me.mnuFichaGuardar, Me.mnuFichaEliminar, Me.mnuFichaAceptar, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(967, 29)
        Me.ToolStrip1.TabIndex = 9
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuFichaSalir
        '
        Me.mnuFichaSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaSalir.Image = Global.WindowsApplication1.My.Resources.Resources.salirN_24t
        Me.mnuFichaSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaSalir.Name = "mnuFichaSalir"
        Me.mnuFichaSalir.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaSalir.Text = "Salir"
        '
        'txtFicha
        '
        Me.txtFicha.Location = New System.Drawing.Point(196, 48)
        Me.txtFicha.Name = "txtFicha"
        Me.txtFicha.Size = New System.Drawing.Size(240, 20)
        Me.txtFicha.TabIndex = 8
        Me.txtFicha.TabStop = False
        '
        'frmFraCampañas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(967, 381)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.txtFicha)
        Me.Name = "frmFraCampañas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Campañas"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.dgvDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents mnuFichaNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaUltimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAceptar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents mnuFichaInicio As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuFichaSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFicha As System.Windows.Forms.TextBox
    Friend WithEvents dgvDetalles As System.Windows.Forms.DataGridView
    Friend WithEvents btnDocAlbFra As System.Windows.Forms.Button
    Friend WithEvents btnDocFactura As System.Windows.Forms.Button
    Friend WithEvents btnDocAlbaran As System.Windows.Forms.Button
    Friend WithEvents btnDocNinguno As System.Windows.Forms.Button
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuDetAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetBorrarFila As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetBorrarTodo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetEliminarFila As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDetMovArriba As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDetMovAbajo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDetListProd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDocBorrar As System.Windows.Forms.Button
End Class
