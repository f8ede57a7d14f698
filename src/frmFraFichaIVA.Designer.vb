<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraFichaIVA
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
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.txtRec = New System.Windows.Forms.TextBox()
        Me.txtIva = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.pnlFind = New System.Windows.Forms.Panel()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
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
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.pnlFind.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvList
        '
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Location = New System.Drawing.Point(8, 30)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.Size = New System.Drawing.Size(470, 238)
        Me.dgvList.TabIndex = 0
        '
        'txtRec
        '
        Me.txtRec.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRec.Location = New System.Drawing.Point(180, 162)
        Me.txtRec.Name = "txtRec"
        Me.txtRec.Size = New System.Drawing.Size(100, 20)
        Me.txtRec.TabIndex = 3
        Me.txtRec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIva
        '
        Me.txtIva.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIva.Location = New System.Drawing.Point(29, 162)
        Me.txtIva.Name = "txtIva"
        Me.txtIva.Size = New System.Drawing.Size(100, 20)
        Me.txtIva.TabIndex = 2
        Me.txtIva.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNombre
        '
        Me.txtNombre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNombre.Location = New System.Drawing.Point(29, 77)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(332, 20)
        Me.txtNombre.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlFind)
        Me.TabPage1.Controls.Add(Me.dgvList)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(499, 290)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Listado"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlFind
        '
        Me.pnlFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFind.Controls.Add(Me.lblFind)
        Me.pnlFind.Controls.Add(Me.txtFind)
        Me.pnlFind.Location = New System.Drawing.Point(24, 109)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(417, 72)
        Me.pnlFind.TabIndex = 11
        '
        'lblFind
        '
        Me.lblFind.Location = New System.Drawing.Point(31, 4)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(348, 23)
        Me.lblFind.TabIndex = 1
        Me.lblFind.Text = "Buscar :"
        Me.lblFind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFind
        '
        Me.txtFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFind.Location = New System.Drawing.Point(24, 34)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(355, 20)
        Me.txtFind.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.txtRec)
        Me.TabPage2.Controls.Add(Me.txtIva)
        Me.TabPage2.Controls.Add(Me.txtNombre)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(499, 290)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Iva"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(177, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 23)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "% Rec Equivalencia"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(26, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "% Iva"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(26, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Nombre"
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
        Me.TabControl1.Size = New System.Drawing.Size(507, 316)
        Me.TabControl1.TabIndex = 7
        '
        'txtFicha
        '
        Me.txtFicha.Location = New System.Drawing.Point(133, 48)
        Me.txtFicha.Name = "txtFicha"
        Me.txtFicha.Size = New System.Drawing.Size(240, 20)
        Me.txtFicha.TabIndex = 8
        Me.txtFicha.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaInicio, Me.mnuFichaAnterior, Me.mnuFichaSiguiente, Me.mnuFichaUltimo, Me.mnuFichaNuevo, Me.mnuFichaGuardar, Me.mnuFichaEliminar, Me.mnuFichaAceptar, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(507, 29)
        Me.ToolStrip1.TabIndex = 9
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
        'frmFraFichaIVA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 381)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.txtFicha)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFraFichaIVA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tipos de IVA"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents txtRec As System.Windows.Forms.TextBox
    Friend WithEvents txtIva As System.Windows.Forms.TextBox
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtFicha As System.Windows.Forms.TextBox
    Friend WithEvents pnlFind As System.Windows.Forms.Panel
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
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
End Class
