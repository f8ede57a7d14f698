<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraImpresos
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
        Me.mnuImprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPagInicio = New System.Windows.Forms.ToolStripButton()
        Me.mnuPagAnterior = New System.Windows.Forms.ToolStripButton()
        Me.lblPagina = New System.Windows.Forms.ToolStripLabel()
        Me.mnuPagSiguiente = New System.Windows.Forms.ToolStripButton()
        Me.mnuPagUltimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSalir = New System.Windows.Forms.ToolStripButton()
        Me.ppcImpreso = New System.Windows.Forms.PrintPreviewControl()
        Me.pdImpreso = New System.Drawing.Printing.PrintDocument()
        Me.dlgImprimir = New System.Windows.Forms.PrintDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 22)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImprimir, Me.ToolStripSeparator1, Me.mnuPagInicio, Me.mnuPagAnterior, Me.lblPagina, Me.mnuPagSiguiente, Me.mnuPagUltimo, Me.ToolStripSeparator2, Me.mnuSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(784, 29)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuImprimir.Image = My.Resources.Resources.Print_24t
        Me.mnuImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(28, 26)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 29)
        '
        'mnuPagInicio
        '
        Me.mnuPagInicio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPagInicio.Image = My.Resources.Resources.b_dizq_24t
        Me.mnuPagInicio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPagInicio.Name = "mnuPagInicio"
        Me.mnuPagInicio.Size = New System.Drawing.Size(28, 26)
        Me.mnuPagInicio.Text = "Primera Página"
        '
        'mnuPagAnterior
        '
        Me.mnuPagAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPagAnterior.Image = My.Resources.Resources.b_izq_24t
        Me.mnuPagAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPagAnterior.Name = "mnuPagAnterior"
        Me.mnuPagAnterior.Size = New System.Drawing.Size(28, 26)
        Me.mnuPagAnterior.Text = "Página Anterior"
        '
        'lblPagina
        '
        Me.lblPagina.Name = "lblPagina"
        Me.lblPagina.Size = New System.Drawing.Size(100, 26)
        Me.lblPagina.Text = "Página 0 de 0"
        '
        'mnuPagSiguiente
        '
        Me.mnuPagSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPagSiguiente.Image = My.Resources.Resources.b_dch_24t
        Me.mnuPagSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPagSiguiente.Name = "mnuPagSiguiente"
        Me.mnuPagSiguiente.Size = New System.Drawing.Size(28, 26)
        Me.mnuPagSiguiente.Text = "Página Siguiente"
        '
        'mnuPagUltimo
        '
        Me.mnuPagUltimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPagUltimo.Image = My.Resources.Resources.b_ddch_24t
        Me.mnuPagUltimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPagUltimo.Name = "mnuPagUltimo"
        Me.mnuPagUltimo.Size = New System.Drawing.Size(28, 26)
        Me.mnuPagUltimo.Text = "Última Página"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 29)
        '
        'mnuSalir
        '
        Me.mnuSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuSalir.Image = My.Resources.Resources.salirN_24t
        Me.mnuSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSalir.Name = "mnuSalir"
        Me.mnuSalir.Size = New System.Drawing.Size(28, 26)
        Me.mnuSalir.Text = "Salir"
        '
        'ppcImpreso
        '
        Me.ppcImpreso.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ppcImpreso.Document = Me.pdImpreso
        Me.ppcImpreso.Location = New System.Drawing.Point(0, 29)
        Me.ppcImpreso.Name = "ppcImpreso"
        Me.ppcImpreso.Size = New System.Drawing.Size(784, 532)
        Me.ppcImpreso.TabIndex = 1
        Me.ppcImpreso.UseAntiAlias = True
        '
        'dlgImprimir
        '
        Me.dlgImprimir.Document = Me.pdImpreso
        Me.dlgImprimir.UseEXDialog = True
        '
        'frmFraImpresos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.ppcImpreso)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmFraImpresos"
        Me.Text = "Impresos"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuImprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPagInicio As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuPagAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblPagina As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuPagSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuPagUltimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ppcImpreso As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents pdImpreso As System.Drawing.Printing.PrintDocument
    Friend WithEvents dlgImprimir As System.Windows.Forms.PrintDialog
End Class
