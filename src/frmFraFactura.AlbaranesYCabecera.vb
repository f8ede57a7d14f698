' Builds the invoice form's handlers for attaching and detaching delivery notes, editing the
' invoice number and date, and marking the record as changed. The mFichaChange flag is set by the
' header and notes handlers on keystrokes, and the add and remove buttons refuse to run while it
' is set, so edits must be saved first. Adding shows frmFraListados modally with a query of the
' client's uninvoiced delivery notes, then reads SelectItem and regAlb and calls FacturarAlbaran.
' Both add and remove then reload the invoice through AbrirFactura, behind a frmFraMensaje wait
' message that is shown first and closed last.
Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

#Region "Albaranes"

    Private Sub btnAñadirAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAñadirAlbaran.Click
        Dim qry As String

        ' Adding a note changes the stored invoice, so it is blocked while the form holds unsaved
        ' edits that the reload below would discard.
        If mFichaChange Then
            MsgBox("Para Añadir o Quitar Albaranes antes debe Guardar los Datos.", MsgBoxStyle.OkOnly, "")
        Else
            ' Select Items
            qry = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Base,Albaranes.IVA,Albaranes.CuotaIVA,Albaranes.Importe,Albaranes.FraNum,Albaranes.FP_Id,Albaranes.Cl_Id"
            qry = qry & " FROM Albaranes INNER JOIN Clientes"
            qry = qry & " ON Albaranes.Cl_Id = Clientes.Cl_Id"
            ' Only notes with FraNum equal to 0 or Null count as not yet invoiced, and they are
            ' limited to the invoice's client, mregCli.Cl_Id.
            qry = qry & " WHERE (Albaranes.FraNum = 0 OR Albaranes.FraNum IS Null) AND (Albaranes.Cl_Id = " & CStr(mregCli.Cl_Id) & ")"
            qry = qry & " ORDER BY Albaranes.Numero"

            With frmFraListados
                .QryDs = qry
                .Listado = "Albaranes"

                .ShowDialog()
            End With

            ' SelectItem is read after the modal dialog closes and is reset at once, so a later
            ' cancelled dialog cannot reuse an old selection.
            If SelectItem Then
                SelectItem = False
                frmFraMensaje.lblMensaje.Text = "Añadiendo el Albaran. " & vbCrLf & vbCrLf & "¡Espere por favor!"
                Call frmFraMensaje.Show()
                ' The two calls differ only in the seventh argument, which carries the state of
                ' the chkVtos check box.
                If chkVtos.Checked Then
                    Call FacturarAlbaran(regAlb.numero, mregFra.numero, FechaFra.FechaAlbaran, regAlb.fecha, False, False, True, False)
                Else
                    Call FacturarAlbaran(regAlb.numero, mregFra.numero, FechaFra.FechaAlbaran, regAlb.fecha, False, False, False, False)
                End If

                frmFraMensaje.lblMensaje.Text = "Abriendo la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                ' Reloading the invoice refreshes the grids and totals with the note just
                ' attached.
                Call AbrirFactura(mregFra.numero)
                Call frmFraMensaje.Close()
            End If
        End If
    End Sub

    Private Sub btnQuitarAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitarAlbaran.Click
        Dim objCell As DataGridViewCell
        Dim lngNumero As Long

        If mFichaChange Then
            MsgBox("Para Añadir o Quitar Albaranes antes debe Guardar los Datos.", MsgBoxStyle.OkOnly, "")
        Else
            ' Comprobamos si hay Albaranes.
            If dgvAlbaranes.SelectedRows.Count > 0 Then

                frmFraMensaje.lblMensaje.Text = "Quitando el Albaran : " & vbCrLf & vbCrLf & "¡Espere por favor!"
                Call frmFraMensaje.Show()

                If chkVtos.Checked Then
                    ' The note number comes from the row of the current cell, not from
                    ' SelectedRows, which is only checked for being non-empty.
                    objCell = dgvAlbaranes.Item("Numero", dgvAlbaranes.CurrentCell.RowIndex)
                    lngNumero = objCell.Value
                    ' The second argument passes the chkVtos state, as when adding.
                    Call QuitFacturarAlbaran(lngNumero, True)
                    objCell.Value = lngNumero
                Else
                    objCell = dgvAlbaranes.Item("Numero", dgvAlbaranes.CurrentCell.RowIndex)
                    lngNumero = objCell.Value
                    Call QuitFacturarAlbaran(lngNumero, False)
                    objCell.Value = lngNumero
                End If

                frmFraMensaje.lblMensaje.Text = "Abriendo la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                ' The invoice is reloaded so the removed note disappears from dgvAlbaranes.
                Call AbrirFactura(mregFra.numero)
                Call frmFraMensaje.Close()

            End If
        End If
    End Sub

#End Region

#Region "Cabecera"

    Private Sub txtNumFra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFra.KeyDown
        ' KeyDown fires before KeyPress, so any key, Enter included, sets mNumFraChange before
        ' txtNumFra_KeyPress tests it.
        mFichaChange = True
        mNumFraChange = True
    End Sub

    Private Sub txtNumFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFra.KeyPress
        Dim lngCodigo As Long
        Dim strAllowed As String

        ' RETURN.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then ' RETURN.
            ' Seleccionamos la Ficha.
            If mNumFraChange Then
                ' The typed text becomes a Long. For example, "125" opens invoice 125, while "0"
                ' starts a new invoice through NuevaFactura.
                lngCodigo = modSyroRex.ValCDbl(txtNumFra.Text)
                If lngCodigo > 0 Then
                    ' Forzamos un Evento para redibujar la Ventana.
                    Application.DoEvents()

                    frmFraMensaje.lblMensaje.Text = "Abriendo la Factura numero : " & lngCodigo.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    Call frmFraMensaje.Show()
                    Call AbrirFactura(lngCodigo)
                    If lngCodigo = 0 Then
                        Call NuevaFactura()
                    End If
                    Call frmFraMensaje.Close()
                Else
                    Call NuevaFactura()
                End If
                ' Cleared so the record is looked up only once, until another key is typed.
                mNumFraChange = False

                ' Marking Enter as handled keeps it from reaching the text box.
                e.Handled = True
                Exit Sub
            End If
        End If

        mFichaChange = True
        mNumFraChange = True

        ' BACKSPACE.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' Nothing to do.
        Else
            ' Only digits and Backspace get through. Any other character, control characters
            ' included, is dropped.
            strAllowed = "1234567890"
            If strAllowed.IndexOf(e.KeyChar) = -1 Then
                ' Invalid Key.
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtFechaFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFra.KeyPress
        Dim strAllowed As String

        ' Set on every key, Enter included, so even reformatting the date counts as an unsaved
        ' edit.
        mFichaChange = True

        ' BACKSPACE.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' Nothing to do.
        Else
            ' RETURN.
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then ' RETURN.
                ' Nos situamos al final.
                txtFechaFra.SelectionLength = 0
                ' Format
                txtFechaFra.Text = modSyroRex.ValCDate(txtFechaFra.Text, "e", Now.Date)

                e.Handled = True
            Else
                ' Digits and "/" are the only characters allowed, for dates typed like
                ' "15/03/2024".
                strAllowed = "1234567890/"
                If strAllowed.IndexOf(e.KeyChar) = -1 Then
                    ' Invalid Key.
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub txtFechaFra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFra.LostFocus
        ' Nos situamos al final.
        txtFechaFra.SelectionLength = 0
        ' Formateamos.
        txtFechaFra.Text = modSyroRex.ValCDate(txtFechaFra.Text, "e", Now.Date)
    End Sub

#End Region

#Region "Vencimientos"

    Private Sub dgvIvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvIvas.MouseUp
        ' Forzamos a que nunca quede ninguna fila seleccionada.
        dgvIvas.ClearSelection()
    End Sub

    Private Sub dgvVtos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvVtos.MouseUp
        ' Forzamos a que nunca quede ninguna fila seleccionada.
        dgvVtos.ClearSelection()
    End Sub

#End Region

#Region "Más Datos"
    Private Sub txtObservCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservCliente.KeyPress
        ' Typing in any of the three notes boxes marks the record as changed, which blocks adding
        ' or removing notes until it is saved.
        mFichaChange = True
    End Sub

    Private Sub txtObservFacturaInt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservFacturaInt.KeyPress
        mFichaChange = True
    End Sub

    Private Sub txtObservFacturaImp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservFacturaImp.KeyPress
        mFichaChange = True
    End Sub

#End Region

End Class
