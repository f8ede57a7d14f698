' Designer half of a Windows Forms form. The constructor builds the controls through
' InitializeComponent, and Dispose frees the designer's component container before the base form
' cleans up. The class also holds record fields, Double amounts and Boolean flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed if freeing the container
        ' throws.
        Try
            ' The container is freed only on an explicit Dispose call, not during finalization,
            ' and only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTipbtnListFP As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnAñadirAlbaran As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipbtnQuitarAlbaran As System.Windows.Forms.ToolTip
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    Dim mregCli As datCli
    Dim mregFra As datFra
    Dim mregFP As datFP

    ''' <summary>
    ''' These Double fields start at zero.
    ''' </summary>
    Dim tBase As Double
    Dim tIva As Double
    Dim tImporte As Double
    ''' <summary>
    ''' Both flags start False until other code sets them.
    ''' </summary>
    Dim mFichaChange As Boolean
    Dim mNumFraChange As Boolean

End Class
