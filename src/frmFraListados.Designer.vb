<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraListados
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuFichaInicio = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAnterior = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaUltimo = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaAceptar = New System.Windows.Forms.ToolStripButton()
        Me.mnuFichaSalir = New System.Windows.Forms.ToolStripButton()
        Me.dgvListados = New System.Windows.Forms.DataGridView()
        Me.pnlFind = New System.Windows.Forms.Panel()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgvListados, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFind.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFichaInicio, Me.mnuFichaAnterior, Me.mnuFichaSiguiente, Me.mnuFichaUltimo, Me.mnuFichaAceptar, Me.mnuFichaSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(685, 29)
        Me.ToolStrip1.TabIndex = 7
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
        'dgvListados
        '
        Me.dgvListados.AllowUserToAddRows = False
        Me.dgvListados.AllowUserToDeleteRows = False
        Me.dgvListados.AllowUserToOrderColumns = True
        Me.dgvListados.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvListados.Location = New System.Drawing.Point(10, 65)
        Me.dgvListados.Name = "dgvListados"
        Me.dgvListados.ReadOnly = True
        Me.dgvListados.Size = New System.Drawing.Size(638, 306)
        Me.dgvListados.TabIndex = 8
        '
        'pnlFind
        '
        Me.pnlFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFind.Controls.Add(Me.lblFind)
        Me.pnlFind.Controls.Add(Me.txtFind)
        Me.pnlFind.Location = New System.Drawing.Point(12, 108)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(618, 72)
        Me.pnlFind.TabIndex = 9
        '
        'lblFind
        '
        Me.lblFind.Location = New System.Drawing.Point(31, 4)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(100, 23)
        Me.lblFind.TabIndex = 1
        Me.lblFind.Text = "Buscar :"
        Me.lblFind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFind
        '
        Me.txtFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFind.Location = New System.Drawing.Point(24, 34)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(537, 20)
        Me.txtFind.TabIndex = 0
        '
        'frmFraListados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 407)
        Me.Controls.Add(Me.pnlFind)
        Me.Controls.Add(Me.dgvListados)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Name = "frmFraListados"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Listados"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgvListados, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuFichaInicio As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaUltimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaAceptar As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFichaSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents dgvListados As System.Windows.Forms.DataGridView
    Friend WithEvents pnlFind As System.Windows.Forms.Panel
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents lblFind As System.Windows.Forms.Label
End Class
