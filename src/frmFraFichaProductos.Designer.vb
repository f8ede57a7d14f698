<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraFichaProductos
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
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlFind = New System.Windows.Forms.Panel()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnListIva = New System.Windows.Forms.Button()
        Me.btnListFamilias = New System.Windows.Forms.Button()
        Me.txtDto = New System.Windows.Forms.TextBox()
        Me.txtPrecio = New System.Windows.Forms.TextBox()
        Me.txtUnidades = New System.Windows.Forms.TextBox()
        Me.txtIva = New System.Windows.Forms.TextBox()
        Me.txtFamilia = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.txtFicha = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuFichaInicio = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAnterior = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaUltimo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaNuevo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaGuardar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaEliminar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAceptar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.ToolTipListFam = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipListIva = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlFind.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvList
        '
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Location = New System.Drawing.Point(8, 30)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.Size = New System.Drawing.Size(570, 275)
        Me.dgvList.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl1.Location = New System.Drawing.Point(0, 86)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(615, 355)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlFind)
        Me.TabPage1.Controls.Add(Me.dgvList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(607, 329)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Listado"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlFind
        '
        Me.pnlFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFind.Controls.Add(Me.lblFind)
        Me.pnlFind.Controls.Add(Me.txtFind)
        Me.pnlFind.Location = New System.Drawing.Point(46, 105)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(511, 72)
        Me.pnlFind.TabIndex = 11
        '
        'lblFind
        '
        Me.lblFind.Location = New System.Drawing.Point(21, 8)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(443, 23)
        Me.lblFind.TabIndex = 1
        Me.lblFind.Text = "Buscar :"
        Me.lblFind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFind
        '
        Me.txtFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFind.Location = New System.Drawing.Point(24, 34)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(440, 20)
        Me.txtFind.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.btnListIva)
        Me.TabPage2.Controls.Add(Me.btnListFamilias)
        Me.TabPage2.Controls.Add(Me.txtDto)
        Me.TabPage2.Controls.Add(Me.txtPrecio)
        Me.TabPage2.Controls.Add(Me.txtUnidades)
        Me.TabPage2.Controls.Add(Me.txtIva)
        Me.TabPage2.Controls.Add(Me.txtFamilia)
        Me.TabPage2.Controls.Add(Me.txtNombre)
        Me.TabPage2.Controls.Add(Me.txtCodigo)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(607, 329)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Productos"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(373, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 23)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "% Descuento"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(196, 226)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 23)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Precio"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(26, 226)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 23)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Unidades"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(286, 151)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Iva"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(26, 151)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Familia"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(26, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Concepto"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(26, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Código"
        '
        'btnListIva
        '
        Me.btnListIva.Image = My.Resources.Resources.ListBox_241
        Me.btnListIva.Location = New System.Drawing.Point(497, 177)
        Me.btnListIva.Name = "btnListIva"
        Me.btnListIva.Size = New System.Drawing.Size(32, 32)
        Me.btnListIva.TabIndex = 5
        Me.btnListIva.UseVisualStyleBackColor = True
        '
        'btnListFamilias
        '
        Me.btnListFamilias.Image = My.Resources.Resources.ListBox_241
        Me.btnListFamilias.Location = New System.Drawing.Point(218, 177)
        Me.btnListFamilias.Name = "btnListFamilias"
        Me.btnListFamilias.Size = New System.Drawing.Size(32, 32)
        Me.btnListFamilias.TabIndex = 3
        Me.btnListFamilias.UseVisualStyleBackColor = True
        '
        'txtDto
        '
        Me.txtDto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDto.Location = New System.Drawing.Point(376, 252)
        Me.txtDto.Name = "txtDto"
        Me.txtDto.Size = New System.Drawing.Size(100, 20)
        Me.txtDto.TabIndex = 8
        Me.txtDto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPrecio
        '
        Me.txtPrecio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrecio.Location = New System.Drawing.Point(199, 252)
        Me.txtPrecio.Name = "txtPrecio"
        Me.txtPrecio.Size = New System.Drawing.Size(100, 20)
        Me.txtPrecio.TabIndex = 7
        Me.txtPrecio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtUnidades
        '
        Me.txtUnidades.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUnidades.Location = New System.Drawing.Point(29, 252)
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(100, 20)
        Me.txtUnidades.TabIndex = 6
        Me.txtUnidades.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIva
        '
        Me.txtIva.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIva.Location = New System.Drawing.Point(289, 177)
        Me.txtIva.Name = "txtIva"
        Me.txtIva.ReadOnly = True
        Me.txtIva.Size = New System.Drawing.Size(174, 20)
        Me.txtIva.TabIndex = 4
        '
        'txtFamilia
        '
        Me.txtFamilia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFamilia.Location = New System.Drawing.Point(29, 177)
        Me.txtFamilia.Name = "txtFamilia"
        Me.txtFamilia.ReadOnly = True
        Me.txtFamilia.Size = New System.Drawing.Size(159, 20)
        Me.txtFamilia.TabIndex = 2
        '
        'txtNombre
        '
        Me.txtNombre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNombre.Location = New System.Drawing.Point(29, 107)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(447, 20)
        Me.txtNombre.TabIndex = 1
        '
        'txtCodigo
        '
        Me.txtCodigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodigo.Location = New System.Drawing.Point(29, 40)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(100, 20)
        Me.txtCodigo.TabIndex = 0
        '
        'txtFicha
        '
        Me.txtFicha.Location = New System.Drawing.Point(150, 45)
        Me.txtFicha.Name = "txtFicha"
        Me.txtFicha.Size = New System.Drawing.Size(351, 20)
        Me.txtFicha.TabIndex = 5
        Me.txtFicha.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaInicio, Me.mnuFichaAnterior, Me.mnuFichaSiguiente, Me.mnuFichaUltimo, Me.mnuFichaNuevo, Me.mnuFichaGuardar, Me.mnuFichaEliminar, Me.mnuFichaAceptar, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(615, 29)
        Me.ToolStrip1.TabIndex = 7
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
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
        'mnuFichaNuevo
        '
        Me.mnuFichaNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuFichaNuevo.Image = My.Resources.Resources.nuevoN_24t
        Me.mnuFichaNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFichaNuevo.Name = "mnuFichaNuevo"
        Me.mnuFichaNuevo.Size = New System.Drawing.Size(28, 26)
        Me.mnuFichaNuevo.Text = "Nuevo"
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
        'frmFraFichaProductos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(615, 441)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.txtFicha)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFraFichaProductos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Productos"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtFicha As System.Windows.Forms.TextBox
    Friend WithEvents txtDto As System.Windows.Forms.TextBox
    Friend WithEvents txtPrecio As System.Windows.Forms.TextBox
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents txtIva As System.Windows.Forms.TextBox
    Friend WithEvents txtFamilia As System.Windows.Forms.TextBox
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents btnListIva As System.Windows.Forms.Button
    Friend WithEvents btnListFamilias As System.Windows.Forms.Button
    Friend WithEvents pnlFind As System.Windows.Forms.Panel
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuFichaInicio As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaUltimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAceptar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTipListFam As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipListIva As System.Windows.Forms.ToolTip
End Class
