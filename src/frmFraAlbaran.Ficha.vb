' Holds the album form's event logic for a delivery-note record. It builds the line grid, the VAT
' summary grid and the due-date grid, wires the customer text boxes and finally starts a blank
' record. It then routes toolbar clicks to open, create, save, delete, print, invoice or
' un-invoice the note. The flag mFichaChange is shared by the toolbar handler and the closing
' handler, and it decides whether the user is asked to save first. Every action that changes
' stored data reopens the note by number afterwards, so the screen shows what was saved.
Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Offers a save only when mFichaChange is set. The form is then disposed whatever the answer,
    ''' because closing is never cancelled here.
    ''' </summary>
    Private Sub frmFraAlbaran_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarAlbaran()
            End If
        End If
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Sets up the three grids by column name before NuevoAlbaran runs, since later code reads
    ''' cells by these names. The form opens maximised inside MDIFra.
    ''' </summary>
    Private Sub frmFraAlbaran_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '
        ' Carga formulario
        '
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        ' Hides row headers and allows only single-cell selection with no user-added or resized
        ' rows, so the grid keeps its fixed shape.
        dgvDetalles.RowHeadersVisible = False               ' No Situa Punteros
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToResizeColumns = False
        dgvDetalles.AllowUserToResizeRows = False
        dgvDetalles.Columns.Add("LineaAlb", "Nº")
        dgvDetalles.Columns.Add("Doc", "Doc")
        dgvDetalles.Columns.Add("Fam_Id", "Fam_Id")
        dgvDetalles.Columns.Add("Fam", "Fam")
        dgvDetalles.Columns.Add("Prod_Id", "Prod_Id")
        dgvDetalles.Columns.Add("Codigo", "Codigo")
        dgvDetalles.Columns.Add("Concepto", "Concepto   (Listado = F3)")
        dgvDetalles.Columns.Add("Unidades", "Unidades")
        dgvDetalles.Columns.Add("Precio", "Precio")
        dgvDetalles.Columns.Add("Dto", "% Dto")
        dgvDetalles.Columns.Add("Importe", "Importe")
        dgvDetalles.Columns.Add("Iva_Id", "Iva_Id")
        dgvDetalles.Columns.Add("Iva", "% Iva")
        dgvDetalles.Columns("LineaAlb").Width = 25
        dgvDetalles.Columns("Doc").Width = 25
        ' Fam_Id, Prod_Id and Iva_Id are hidden but stay in the grid, so code can still read their
        ' values by column name.
        dgvDetalles.Columns("Fam_Id").Visible = False
        dgvDetalles.Columns("Fam").Width = 50
        dgvDetalles.Columns("Prod_Id").Visible = False
        dgvDetalles.Columns("Codigo").Width = 100
        dgvDetalles.Columns("Concepto").Width = 250
        dgvDetalles.Columns("Unidades").Width = 100
        dgvDetalles.Columns("Precio").Width = 100
        dgvDetalles.Columns("Dto").Width = 50
        dgvDetalles.Columns("Importe").Width = 100
        dgvDetalles.Columns("Iva_Id").Visible = False
        dgvDetalles.Columns("Iva").Width = 50
        ' Every numeric column is right-aligned with two decimals and thousands separators. For
        ' example, 1234.5 shows as 1,234.50 (the separator depends on the current culture).
        dgvDetalles.Columns("Unidades").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Unidades").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"
        ' These columns cannot be typed into; their values come from code, not from the user.
        dgvDetalles.Columns("LineaAlb").ReadOnly = True
        dgvDetalles.Columns("Fam").ReadOnly = True
        dgvDetalles.Columns("Codigo").ReadOnly = True
        dgvDetalles.Columns("Importe").ReadOnly = True
        dgvDetalles.Columns("Iva").ReadOnly = True
        ' Sorting is turned off so that row order always matches the line numbers written below.
        For Each dgc As DataGridViewColumn In dgvDetalles.Columns
            dgc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Creates ten fixed rows numbered 1 to 10, each starting with Doc set to "T". For example,
        ' the row at index 0 gets LineaAlb = 1.
        dgvDetalles.RowCount = 10
        For Each rFil As DataGridViewRow In dgvDetalles.Rows
            rFil.Cells("LineaAlb").Value = rFil.Index + 1
            rFil.Cells("Doc").Value = "T"
        Next
        ' Puts the current cell on the first line number so editing starts at the top.
        If dgvDetalles.RowCount > 0 Then
            dgvDetalles.FirstDisplayedScrollingRowIndex = 0
            dgvDetalles.CurrentCell = dgvDetalles.Item("LineaAlb", 0)
        End If
        '
        ' Carga Tabla de IVAs
        '
        dgvIvas.RowHeadersVisible = False               ' No Situa Punteros
        dgvIvas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvIvas.MultiSelect = False
        ' The VAT summary grid is display-only: each base has a rate, a quota, a surcharge rate
        ' and a surcharge quota.
        dgvIvas.ReadOnly = True
        dgvIvas.AllowUserToAddRows = False
        dgvIvas.AllowUserToResizeColumns = False
        dgvIvas.AllowUserToResizeRows = False
        dgvIvas.Columns.Add("Base", "Base Imp")
        dgvIvas.Columns.Add("Iva", "% Iva")
        dgvIvas.Columns.Add("cIva", "Cuota")
        dgvIvas.Columns.Add("Rec", "% Rec")
        dgvIvas.Columns.Add("cRec", "Cuota")
        dgvIvas.Columns("Base").Width = 100
        dgvIvas.Columns("Iva").Width = 50
        dgvIvas.Columns("cIva").Width = 100
        dgvIvas.Columns("Rec").Width = 50
        dgvIvas.Columns("cRec").Width = 100
        dgvIvas.Columns("Base").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Base").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("cIva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("cIva").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("Rec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("Rec").DefaultCellStyle.Format = "#,##0.00"
        dgvIvas.Columns("cRec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvIvas.Columns("cRec").DefaultCellStyle.Format = "#,##0.00"
        For Each dgc As DataGridViewColumn In dgvIvas.Columns
            dgc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' The guard stops an index error when the grid has no rows yet.
        If dgvIvas.RowCount > 0 Then
            dgvIvas.FirstDisplayedScrollingRowIndex = 0
            dgvIvas.CurrentCell = dgvIvas.Item("Base", 0)
        End If
        '
        ' Carga Tabla de Plazos y Vencimientos
        '
        dgvVtos.RowHeadersVisible = False               ' No Situa Punteros
        dgvVtos.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvVtos.MultiSelect = False
        ' The due-date grid is also read-only. Dates use the short date pattern, term counts are
        ' whole numbers and amounts have two decimals.
        dgvVtos.ReadOnly = True
        dgvVtos.AllowUserToAddRows = False
        dgvVtos.AllowUserToResizeColumns = False
        dgvVtos.AllowUserToResizeRows = False
        dgvVtos.Columns.Add("FechaVto", "Fecha Vto")
        dgvVtos.Columns.Add("NPlazo", "N Plazo")
        dgvVtos.Columns.Add("TPlazo", "T Plazo")
        dgvVtos.Columns.Add("ImpVto", "Importe")
        dgvVtos.Columns("FechaVto").Width = 100
        dgvVtos.Columns("NPlazo").Width = 50
        dgvVtos.Columns("TPlazo").Width = 50
        dgvVtos.Columns("ImpVto").Width = 100
        dgvVtos.Columns("FechaVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvVtos.Columns("FechaVto").DefaultCellStyle.Format = "d"
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Format = "#,##0.00"
        For Each dgc As DataGridViewColumn In dgvVtos.Columns
            dgc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Only moves the current cell when the grid already has rows.
        If dgvVtos.RowCount > 0 Then
            dgvVtos.FirstDisplayedScrollingRowIndex = 0
            dgvVtos.CurrentCell = dgvDetalles.Item("FechaVto", 0)
        End If
        '
        '
        ' Deshabilita Observ del Clientes
        '
        txtObservCliente.ReadOnly = True
        '
        ' Info de Los botones
        '
        ToolTipbtnFechaFra.SetToolTip(btnFechaFra, "Poner Fecha Actual")
        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        ToolTipbtnListFP.SetToolTip(btnListFP, "Listado Formas de Pago")
        '
        ' Asigna eventos
        '
        AddHandler txtCliCodigo.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNombre.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliDireccion.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNIF.KeyPress, AddressOf btnListClientes_Click
        '
        ' Nuevo Registro
        '
        NuevoAlbaran()
    End Sub

    ''' <summary>
    ''' Every toolbar button is dispatched by its caption text, so renaming a button breaks its case
    ''' here.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        ' Before most actions, pending changes trigger a save prompt. Guardar is excluded because
        ' it saves anyway, and Eliminar is excluded so the user is not asked to save a record
        ' about to be deleted. If the user answers No, mFichaChange stays set, and this is what
        ' makes FacturarAlbaran and AlbaranQuitar refuse below.
        If mFichaChange And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarAlbaran()
                ' Reopens only when saving left a positive number, so the screen reloads the
                ' stored version.
                If mregAlb.numero > 0 Then
                    AbrirAlbaran(mregAlb.numero)
                End If
            End If
        End If
        Select Case e.ClickedItem.Text
            Case "Abrir"
                ' The listing dialog is modal, so SelectItem and regAlb are read only after it
                ' closes.
                frmFraListados.Listado = "Albaranes"
                frmFraListados.ShowDialog()
                If SelectItem Then
                    AbrirAlbaran(regAlb.numero)
                    ' SelectItem is cleared after use so a later Abrir with no choice made does
                    ' not reopen the same note.
                    SelectItem = False
                End If
            Case "Nuevo"
                NuevoAlbaran()
            Case "Nuevo cDatos"
                NuevoAlbaranDat()
            Case "Guardar"
                GuardarAlbaran()
                If mregAlb.numero > 0 Then
                    AbrirAlbaran(mregAlb.numero)
                End If
            Case "Eliminar"
                ' Deletion is offered only for a note that already has a positive Alb_Id. The
                ' warning explains that an invoice left with no notes is kept, not removed.
                If mregAlb.Alb_Id > 0 Then
                    Dim vMsg As String = "¿Desea Eliminar el Albaran?" & vbCrLf & vbCrLf
                    vMsg &= "¡Atención! Si se eliminan todos los Albaranes de una Factura, " & vbCrLf
                    vMsg &= "esta se queda vacia, pero NO se Elimina."
                    If MsgBox(vMsg, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                        ' The message form is shown modeless as a wait notice while the delete
                        ' runs. The screen is then reset to a blank note.
                        frmFraMensaje.lblMensaje.Text = "Eliminando el Albaran." & vbCrLf & vbCrLf & "¡Espere por favor!"
                        frmFraMensaje.Show()
                        EliminarAlbaran(0, mregAlb.Alb_Id)
                        NuevoAlbaran()
                        frmFraMensaje.Close()
                    End If
                End If
            Case "Imprimir"
                ' Passes the current number and the document kind to the print form, which is
                ' shown modeless.
                frmFraImpresos.Numero = mregAlb.numero
                frmFraImpresos.PrintDoc = "Albaran"
                frmFraImpresos.Show()
            Case "FacturarAlbaran"
                ' Invoicing needs saved data. After a No at the prompt above, mFichaChange is
                ' still set and the action stops here.
                If mFichaChange Then
                    MsgBox("Para Facturar el Albaran antes debe Guardar los Datos.", , "")
                Else
                    ' The number is taken from txtNumFra and stored in an Integer. Only a positive
                    ' result goes on.
                    Dim vNumAlb As Integer = ValCDbl(txtNumFra.Text)
                    If vNumAlb > 0 Then
                        ' The number is copied into a Long. After the call it is copied back, so
                        ' the reopen uses whatever value FacturarAlbaran leaves in pNumAlb. The
                        ' note's date and today's date are passed along with four fixed flags.
                        Dim pNumAlb As Long = vNumAlb, pAlb_Id As Long = 0
                        FacturarAlbaran(pNumAlb, pAlb_Id, FechaFra.FechaAlbaran, Now.Date, False, False, True, True)
                        vNumAlb = pNumAlb
                        AbrirAlbaran(vNumAlb)
                    End If
                End If
            Case "AlbaranQuitar"
                ' Same rule as invoicing: unsaved changes block removing the note from its
                ' invoice.
                If mFichaChange Then
                    MsgBox("Para Quitar el Albaran de su Factura antes debe Guardar los Datos.", , "")
                Else
                    Dim vNumAlb As Integer = ValCDbl(txtNumFra.Text)
                    If vNumAlb > 0 Then
                        frmFraMensaje.lblMensaje.Text = "Quitando el Albaran de la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                        frmFraMensaje.Show()
                        ' The note is removed from its invoice and then reopened by number, so the
                        ' screen shows its state without the invoice.
                        QuitFacturarAlbaran(vNumAlb, False)
                        AbrirAlbaran(vNumAlb)
                        frmFraMensaje.Close()
                    End If
                End If
            Case "Salir"
                ' The flag is cleared before Close so FormClosing does not ask a second time. Any
                ' save offer for this button has already happened at the top of this handler.
                mFichaChange = False
                Me.Close()
        End Select

    End Sub

End Class
