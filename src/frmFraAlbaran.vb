' A Windows Forms child window, split across partial class files, that InitializeComponent fills
' with two tool strips of buttons and several labels. The constructor builds the controls first
' and then sets MDIFra as the MDI parent. The form also keeps per-instance state shared by its
' methods: the control held in currentEditor, records of types datCli, datAlb and datFP, three
' Double totals and two change flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MdiParent is set only after InitializeComponent has returned, so the controls already exist
    ''' when the form is attached to its parent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' The parent is set before the window exists: under Mono, setting it in Load makes the
        ' window again, loads the form twice and leaves a stale window that ends the program when
        ' the form closes.
        Me.MdiParent = MDIFra
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), and only
            ' when it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these buttons' events.
    ''' </summary>
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Because currentEditor is WithEvents, assigning a different control moves its Handles-bound
    ''' handlers from the old control to the new one.
    ''' </summary>
    Dim WithEvents currentEditor As Control
    Dim mregCli As datCli
    Dim mregAlb As datAlb
    Dim mregFP As datFP
    ''' <summary>
    ''' These totals start at 0 until a method assigns them.
    ''' </summary>
    Dim tBase As Double
    Dim tIva As Double
    Dim tImporte As Double
    ''' <summary>
    ''' Both flags start False.
    ''' </summary>
    Dim mFichaChange As Boolean
    Dim mNumFraChange As Boolean

End Class
