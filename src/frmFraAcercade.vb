''' <summary>
''' Dialog that shows a fixed informational text and closes on a click on the form body, Label1 or
''' Label6, or on a key press.
''' </summary>
Public Class frmFraAcercade
    ''' <summary>
    ''' Holds the text while Load builds it; it is read only once, when it is copied to Label6.
    ''' </summary>
    Private strMensaje As String
    Private Sub frmFraAcercade_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Sets the shared flag gProgramaDemo to False each time this form loads, before any text
        ' is built.
        gProgramaDemo = False
        ' The text is built by appending line by line; each line ends in vbCrLf, and a doubled
        ' vbCrLf leaves a blank line after the header lines.
        strMensaje = "        Visite nuestra pagina web www.valrerix.es" & vbCrLf & vbCrLf
        strMensaje = strMensaje & "Plataforma RAGFRAW Y RAGLIGW con funciones mas avanzadas." & vbCrLf & vbCrLf
        strMensaje = strMensaje & "- Emisión de facturas con distintos tipos de iva, recargo equivalencia y retención fiscal." & vbCrLf
        strMensaje = strMensaje & "- Emisión de facturas en archivo PDF para remitir a sus clientes por email." & vbCrLf
        strMensaje = strMensaje & "- Emisión de factura electrónica con firma digital." & vbCrLf
        strMensaje = strMensaje & "- Registro y contabilización automática de las facturas recibidas en formato electrónico." & vbCrLf
        strMensaje = strMensaje & "- Registro Libros de Ingresos y Gastos." & vbCrLf
        strMensaje = strMensaje & "- Registro de facturas con retención fiscal." & vbCrLf
        strMensaje = strMensaje & "- Registro de Inmovilizado." & vbCrLf
        strMensaje = strMensaje & "- Amortización Inmovilizado." & vbCrLf
        strMensaje = strMensaje & "- Informes de Perdidas y Ganancias." & vbCrLf
        strMensaje = strMensaje & "- Control de Tesorería." & vbCrLf
        strMensaje = strMensaje & "- Edición de Cobros y Pagos." & vbCrLf
        strMensaje = strMensaje & "- Emisión de Archivos de Remesas de Adeudos en formato SEPA CORE y B2B para remitir a nuestro banco." & vbCrLf
        strMensaje = strMensaje & "- Emisión de Archivos de Remesas de Transferencias de Pagos en formato SEPA para remitir a nuestro banco." & vbCrLf
        strMensaje = strMensaje & "- Calculo automático de las Declaraciones Fiscales Modelo 130, 303, 111 y 115 y generación de los archivos para remitir a la Agencia Tributaria Española." & vbCrLf
        strMensaje = strMensaje & "- Archivos en servidor central, para poder dar un servicio y mantenimiento rápido y eficaz." & vbCrLf

        ' Assigned once, after every append, so the label shows the complete text in a single
        ' update.
        Me.Label6.Text = strMensaje
    End Sub

    ''' <summary>
    ''' Each close handler calls only Me.Close(), so a click on the form body, Label1 or Label6 ends
    ''' the dialog the same way.
    ''' </summary>
    Private Sub frmFraAcercade_Click(sender As Object, e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' KeyPress is raised only for keys that produce a character, so a key such as an arrow does
    ''' not close the form through this handler.
    ''' </summary>
    Private Sub frmFraAcercade_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Me.Close()
    End Sub

    Private Sub Label6_Click(sender As System.Object, e As System.EventArgs) Handles Label6.Click
        Me.Close()
    End Sub
End Class
