''' <summary>
''' Ventana de espera. Se muestra sin bloquear mientras el llamador sigue trabajando en el mismo hilo,
''' así que se pinta ella misma al mostrarse y cada vez que cambia el texto.
''' </summary>
Public Class frmFraMensaje

    Private Sub frmFraMensaje_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.Refresh()
    End Sub

    Private Sub lblMensaje_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMensaje.TextChanged
        If Me.Visible Then Me.Refresh()
    End Sub

End Class
