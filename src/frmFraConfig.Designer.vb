<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraConfig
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
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnAbrirArchivo = New System.Windows.Forms.Button()
        Me.lblArchivo = New System.Windows.Forms.Label()
        Me.btnHacerCopia = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtArchivoCopia = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(651, 298)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 9
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(51, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Base de Datos :"
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(539, 298)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.TabIndex = 7
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnAbrirArchivo
        '
        Me.btnAbrirArchivo.Location = New System.Drawing.Point(651, 65)
        Me.btnAbrirArchivo.Name = "btnAbrirArchivo"
        Me.btnAbrirArchivo.Size = New System.Drawing.Size(75, 23)
        Me.btnAbrirArchivo.TabIndex = 6
        Me.btnAbrirArchivo.Text = "Abrir Archivo"
        Me.btnAbrirArchivo.UseVisualStyleBackColor = True
        '
        'lblArchivo
        '
        Me.lblArchivo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblArchivo.Location = New System.Drawing.Point(43, 65)
        Me.lblArchivo.Name = "lblArchivo"
        Me.lblArchivo.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblArchivo.Size = New System.Drawing.Size(539, 23)
        Me.lblArchivo.TabIndex = 5
        '
        'btnHacerCopia
        '
        Me.btnHacerCopia.Location = New System.Drawing.Point(651, 184)
        Me.btnHacerCopia.Name = "btnHacerCopia"
        Me.btnHacerCopia.Size = New System.Drawing.Size(75, 23)
        Me.btnHacerCopia.TabIndex = 12
        Me.btnHacerCopia.Text = "Hacer Copia"
        Me.btnHacerCopia.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(51, 162)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Nombre del nuevo Archivo :"
        '
        'txtArchivoCopia
        '
        Me.txtArchivoCopia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtArchivoCopia.Location = New System.Drawing.Point(43, 187)
        Me.txtArchivoCopia.Name = "txtArchivoCopia"
        Me.txtArchivoCopia.Size = New System.Drawing.Size(539, 20)
        Me.txtArchivoCopia.TabIndex = 10
        '
        'frmFraConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 362)
        Me.Controls.Add(Me.btnHacerCopia)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtArchivoCopia)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnAbrirArchivo)
        Me.Controls.Add(Me.lblArchivo)
        Me.Name = "frmFraConfig"
        Me.Text = "Configurar Aplicación"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnAbrirArchivo As System.Windows.Forms.Button
    Friend WithEvents lblArchivo As System.Windows.Forms.Label
    Friend WithEvents btnHacerCopia As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtArchivoCopia As System.Windows.Forms.TextBox
End Class
