' Runs the invoice editing form inside the MDI parent. Load builds four grids: the editable detail
' lines, and read-only grids for the VAT breakdown, the due dates and the delivery notes. It then
' opens an empty invoice. Toolbar clicks lead to opening, creating, saving, deleting, printing or
' leaving. When mFichaChange is set, the user is first offered a save. Picker dialogs report their
' choice through the shared SelectItem flag and the reg* records, which are copied into the form's
' m* records before Recalcular runs.
Imports System.Data.OleDb


Partial Public Class frmFraFactura

    Inherits System.Windows.Forms.Form

    Private WithEvents currentEditor As System.Windows.Forms.Control

    ''' <summary>
    ''' Offers a save only when mFichaChange is set. The "Salir" toolbar item clears that flag
    ''' before calling Close, so leaving from the toolbar is not prompted a second time here.
    ''' </summary>
    Private Sub frmFraFactura_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mFichaChange = True Then
            ' Answering No closes without saving.
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = vbYes Then
                GuardarFactura()
            End If
        End If

        ' Runs whatever the answer was, so the form is disposed each time it closes.
        Me.Dispose()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Load must finish building every grid column before NuevaFactura runs at the end, because
    ''' CellBeginEdit and the other routines look up cells by these column names.
    ''' </summary>
    Private Sub frmFraFactura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objColumn As DataGridViewColumn
        Dim objColumnIvas As DataGridViewColumn
        Dim objColumnVtos As DataGridViewColumn

        ' Docks the form as a child of the MDIFra window before it is maximized inside it.
        Me.MdiParent = MDIFra

        Me.WindowState = FormWindowState.Maximized

        '-->Propiedades de dgvDetalles
        dgvDetalles.RowHeadersVisible = False
        ' The user selects one cell at a time and cannot add rows, so new detail rows only come
        ' from code: here and in CellBeginEdit.
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToResizeColumns = False
        dgvDetalles.AllowUserToResizeRows = False

        '-->Definicion y Formato de las Columnas
        dgvDetalles.Columns.Add("LineaFra", "Nº")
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
        dgvDetalles.Columns.Add("LineaAlb", "LineaAlb")
        dgvDetalles.Columns.Add("Fra_Id", "Fra_Id")
        dgvDetalles.Columns.Add("Alb_Id", "Alb_Id")

        ' Columns with Visible = False get no width because they are never drawn.
        dgvDetalles.Columns("LineaFra").Width = 25
        dgvDetalles.Columns("Doc").Width = 25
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
        dgvDetalles.Columns("LineaAlb").Visible = False
        dgvDetalles.Columns("Fra_Id").Visible = False
        dgvDetalles.Columns("Alb_Id").Visible = False

        ' The numeric columns show two decimals with thousands grouping. CellBeginEdit temporarily
        ' rewrites an edited value without grouping.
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

        ' These columns are filled by code rather than typed, so the user cannot overwrite the
        ' line number, family, code, amount or VAT rate.
        dgvDetalles.Columns("LineaFra").ReadOnly = True
        dgvDetalles.Columns("Fam").ReadOnly = True
        dgvDetalles.Columns("Codigo").ReadOnly = True
        dgvDetalles.Columns("Importe").ReadOnly = True
        dgvDetalles.Columns("Iva").ReadOnly = True

        '-->Ocultar Enlace para Ordenacion en Columnas
        For Each objColumn In dgvDetalles.Columns
            ' Turning sorting off keeps row order tied to LineaFra. Sorting by a header would
            ' scramble the numbering.
            objColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        '-->Creamos las primeras 10 columnas
        dgvDetalles.RowCount = 10
        ' Each row gets LineaFra = Index + 1, so row index 0 shows 1 and index 9 shows 10. Doc is
        ' set to "T", the same value CellBeginEdit gives to rows it appends.
        For Each objRow As DataGridViewRow In dgvDetalles.Rows
            objRow.Cells("LineaFra").Value = objRow.Index + 1
            objRow.Cells("Doc").Value = "T"
        Next

        '-->Situamos el puntero en la primera celda
        If dgvDetalles.RowCount > 0 Then
            dgvDetalles.FirstDisplayedScrollingRowIndex = 0
            ' Puts the caret on the first row's line-number cell so keyboard navigation starts at
            ' the top.
            dgvDetalles.CurrentCell = dgvDetalles.Item("LineaFra", 0)
        End If

        '-->Propiedades de dgvIvas
        dgvIvas.RowHeadersVisible = False
        dgvIvas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvIvas.MultiSelect = False
        ' The VAT grid is read-only and allows no user rows; its contents come only from code.
        dgvIvas.ReadOnly = True
        dgvIvas.AllowUserToAddRows = False
        dgvIvas.AllowUserToResizeColumns = False
        dgvIvas.AllowUserToResizeRows = False

        '-->Definicion y Formato de las Columnas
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

        '-->Ocultar Enlace para Ordenacion en Columnas
        For Each objColumnIvas In dgvIvas.Columns
            objColumnIvas.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        '-->Situamos el puntero en la primera celda
        If dgvIvas.RowCount > 0 Then
            dgvIvas.FirstDisplayedScrollingRowIndex = 0
            dgvIvas.CurrentCell = dgvIvas.Item("Base", 0)
        End If

        '-->Propiedades de dgvVtos
        dgvVtos.RowHeadersVisible = False
        dgvVtos.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvVtos.MultiSelect = False
        ' Due dates are also read-only and filled by code.
        dgvVtos.ReadOnly = True
        dgvVtos.AllowUserToAddRows = False
        dgvVtos.AllowUserToResizeColumns = False
        dgvVtos.AllowUserToResizeRows = False

        '-->Definicion y Formato de las Columnas
        dgvVtos.Columns.Add("FechaVto", "Fecha Vto")
        dgvVtos.Columns.Add("NPlazo", "N Plazo")
        dgvVtos.Columns.Add("TPlazo", "T Plazo")
        dgvVtos.Columns.Add("ImpVto", "Importe")

        dgvVtos.Columns("FechaVto").Width = 100
        dgvVtos.Columns("NPlazo").Width = 50
        dgvVtos.Columns("TPlazo").Width = 50
        dgvVtos.Columns("ImpVto").Width = 100

        dgvVtos.Columns("FechaVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' "d" shows the short date pattern of the current culture, while the plazo columns show
        ' whole numbers.
        dgvVtos.Columns("FechaVto").DefaultCellStyle.Format = "d"
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("NPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("TPlazo").DefaultCellStyle.Format = "#,##0"
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvVtos.Columns("ImpVto").DefaultCellStyle.Format = "#,##0.00"

        '-->Ocultar Enlace para Ordenacion en Columnas
        For Each objColumnVtos In dgvVtos.Columns
            objColumnVtos.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        '-->Situamos el puntero en la primera celda
        If dgvVtos.RowCount > 0 Then
            dgvVtos.FirstDisplayedScrollingRowIndex = 0
            dgvVtos.CurrentCell = dgvDetalles.Item("FechaVto", 0)
        End If

        '-->Propiedades de dgvAlbaraness
        dgvAlbaranes.RowHeadersVisible = False
        ' Full-row selection means a click picks a whole delivery note. The "Quitar el Albaran
        ' seleccionado" button acts on that selection.
        dgvAlbaranes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvAlbaranes.MultiSelect = False
        dgvAlbaranes.ReadOnly = True
        dgvAlbaranes.AllowUserToAddRows = False
        dgvAlbaranes.AllowUserToResizeColumns = False
        dgvAlbaranes.AllowUserToResizeRows = False

        '-->Definicion y Formato de las Columnas
        dgvAlbaranes.Columns.Add("Numero", "Numero")
        dgvAlbaranes.Columns.Add("Fecha", "Fecha")
        dgvAlbaranes.Columns.Add("Base", "Base")
        dgvAlbaranes.Columns.Add("Importe", "Importe")

        dgvAlbaranes.Columns("Numero").Width = 100
        dgvAlbaranes.Columns("Fecha").Width = 100
        dgvAlbaranes.Columns("Base").Width = 100
        dgvAlbaranes.Columns("Importe").Width = 100

        dgvAlbaranes.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Numero").DefaultCellStyle.Format = "#,##0"
        dgvAlbaranes.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvAlbaranes.Columns("Fecha").DefaultCellStyle.Format = "d"
        dgvAlbaranes.Columns("Base").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Base").DefaultCellStyle.Format = "#,##0.00"
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        '-->Ocultar Enlace para Ordenacion en Columnas
        For Each objColumnVtos In dgvAlbaranes.Columns
            objColumnVtos.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        '-->Situamos el puntero en la primera celda
        If dgvAlbaranes.RowCount > 0 Then
            dgvAlbaranes.FirstDisplayedScrollingRowIndex = 0
            dgvAlbaranes.CurrentCell = dgvDetalles.Item("Numero", 0)
        End If

        ' Client observations are display-only here; btnListClientes_Click fills them from the
        ' chosen client.
        txtObservCliente.ReadOnly = True

        '-->ToolTip Txt Descripciones Extendidas
        ToolTipbtnFechaFra.SetToolTip(btnFechaFra, "Poner Fecha Actual")
        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        ToolTipbtnListFP.SetToolTip(btnListFP, "Listado Formas de Pago")
        ToolTipbtnAñadirAlbaran.SetToolTip(btnAñadirAlbaran, "Añadir Albaran. Listado de Albaranes")
        ToolTipbtnQuitarAlbaran.SetToolTip(btnQuitarAlbaran, "Quitar el Albaran seleccionado")

        ' Each key press in these four client boxes opens the client picker instead of typing
        ' text. VB's relaxed delegate conversion lets the Click handler's EventArgs signature
        ' accept KeyPressEventArgs.
        AddHandler txtCliCodigo.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNombre.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliDireccion.KeyPress, AddressOf btnListClientes_Click
        AddHandler txtCliNIF.KeyPress, AddressOf btnListClientes_Click

        '-->Abrir Factura vacia
        NuevaFactura()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Actions are chosen by the clicked item's Text. Renaming a toolbar item changes which Case,
    ''' if any, it reaches.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        Dim strMensaje As String

        ' Guardar and Eliminar are left out: one saves anyway, and the other discards the invoice.
        ' Every other item, including Salir, first offers to save pending changes.
        If mFichaChange = True And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = vbYes Then
                GuardarFactura()
                ' Reopening only when numero is above zero reloads the stored invoice into the
                ' form after the save.
                If mregFra.numero > 0 Then
                    AbrirFactura(mregFra.numero)
                End If
            End If
        End If

        Select Case e.ClickedItem.Text
            Case "Abrir"
                frmFraListados.Listado = "Facturas"
                frmFraListados.ShowDialog()
                ' frmFraListados reports a pick through the shared SelectItem and regFra.
                ' SelectItem is reset after use so the next dialog does not see a stale True.
                If SelectItem = True Then
                    frmFraMensaje.lblMensaje.Text = "Abriendo la Factura numero : " & regFra.numero.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    ' The message form is shown modelessly, so it stays visible while AbrirFactura
                    ' runs, and it is closed afterwards.
                    frmFraMensaje.Show()
                    AbrirFactura(regFra.numero)
                    SelectItem = False
                    frmFraMensaje.Close()
                End If

            Case "Nuevo"
                NuevaFactura()

            Case "Nuevo cDatos"
                NuevaFacturaDat()

            Case "Guardar"
                frmFraMensaje.lblMensaje.Text = "Guardando la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                frmFraMensaje.Show()
                GuardarFactura()
                If mregFra.numero > 0 Then
                    AbrirFactura(mregFra.numero)

                End If

                frmFraMensaje.Close()

            Case "Eliminar"
                ' Only an invoice with a number above zero can be deleted; an unsaved one is
                ' ignored.
                If mregFra.numero > 0 Then
                    ' chkVtos picks which warning text is shown and is passed to EliminarFactura
                    ' as its third argument, so the text and the action follow the same checkbox.
                    If chkVtos.Checked = True Then
                        strMensaje = "¿Desea Eliminar la Factura?" & vbCrLf & vbCrLf
                        strMensaje = strMensaje & "Se Eliminará la Factura. Los Albaranes NO se Eliminan." & vbCrLf & vbCrLf
                        strMensaje = strMensaje & "Se Eliminarán los Vencimientos de la Factura."
                    Else
                        strMensaje = "¿Desea Eliminar la Factura?" & vbCrLf & vbCrLf
                        strMensaje = strMensaje & "Se Eliminará la Factura. Los Albaranes NO se Eliminan." & vbCrLf & vbCrLf
                        strMensaje = strMensaje & "NO se Eliminarán los Vencimientos de la Factura."
                    End If

                    If MsgBox(strMensaje, MsgBoxStyle.YesNo, "") = vbYes Then
                        frmFraMensaje.lblMensaje.Text = "Eliminando la Factura." & vbCrLf & vbCrLf & "¡Espere por favor!"
                        frmFraMensaje.Show()
                        EliminarFactura(mregFra.numero, 0, chkVtos.Checked)
                        ' After deletion the form is reset to a blank invoice, so the deleted
                        ' number is not left on screen.
                        NuevaFactura()
                        frmFraMensaje.Close()
                    End If
                End If


            Case "Imprimir"
                ' The printing form receives the current invoice number and the document kind, and
                ' is shown modelessly.
                frmFraImpresos.Numero = mregFra.numero
                frmFraImpresos.PrintDoc = "Factura"
                frmFraImpresos.Show()

            Case "Salir"
                ' Clearing the flag stops FormClosing from asking again. A save, if wanted, was
                ' already offered by the check above.
                mFichaChange = False
                Me.Close()

        End Select

        Exit Sub
    End Sub

    ''' <summary>
    ''' Swaps the payment method for the current invoice only; the client's stored method is
    ''' untouched.
    ''' </summary>
    Private Sub btnListFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFP.Click

        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()
        If SelectItem = True Then
            SelectItem = False
            ' The picked record is copied into mregFP, and its id into mregFra, before Recalcular
            ' runs.
            mregFP = regFP
            mregFra.FP_Id = regFP.FP_Id
            txtFP.Text = mregFP.Nombre
            Recalcular()
            mFichaChange = True
        End If

        Exit Sub
    End Sub

    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click

        ' Shows the client form modally; a pick comes back through SelectItem and regCli.
        frmFraFichaClientes.Tag = "Salir"
        frmFraFichaClientes.ShowDialog()
        If SelectItem = True Then
            mregCli = regCli
            ' Payment method and VAT regime come from the client. FP_Id is overwritten again below
            ' with the resolved method.
            mregFra.FP_Id = mregCli.FP_Id
            mregFra.RIva_Id = mregCli.RIva_Id
            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Nombre
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtBanco.Text = mregCli.Banco
            txtBIC.Text = mregCli.BIC
            txtIBAN.Text = mregCli.IBAN
            txtObservCliente.Text = mregCli.ObservInt
            txtObservFacturaImp.Text = mregCli.ObservFra

            '-->Datos FP
            Dim dsFP As New DataSet
            Dim strSQLFP As String
            Dim daFP As OleDbDataAdapter
            Dim regFPTable As DataRow
            Dim ex As Exception

            ' Reloads the client's payment method from the FP table so that the plazos and day
            ' fields in mregFP match the database.
            strSQLFP = "SELECT * FROM FP WHERE FP_Id = " & mregCli.FP_Id
            daFP = New OleDb.OleDbDataAdapter(strSQLFP, ConexionConBD)
            ' AddWithKey together with FillSchema brings in the table's key information along with
            ' the rows.
            daFP.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daFP.FillSchema(dsFP, SchemaType.Source, "FP")
            daFP.Fill(dsFP, "FP")

            ' When the client's FP_Id has no row, every field falls back to regFPdef. For example,
            ' a client with FP_Id 7 and no FP row 7 gets regFPdef.FP_Id written into mregFra.FP_Id
            ' on the line after this block.
            If dsFP.Tables("FP").Rows.Count = 0 Then
                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM
            Else
                regFPTable = dsFP.Tables("FP").Rows(0)
                ' Row values are assigned straight into mregFP's fields and rely on implicit
                ' conversion.
                mregFP.FP_Id = regFPTable.Item("FP_Id")
                mregFP.Nombre = regFPTable.Item("Nombre")
                mregFP.Plazos = regFPTable.Item("Plazos")
                mregFP.PDias = regFPTable.Item("PDias")
                mregFP.MDias = regFPTable.Item("MDias")
                mregFP.DM = regFPTable.Item("DM")
                regFPTable = Nothing
            End If
            mregFra.FP_Id = mregFP.FP_Id
            txtFP.Text = mregFP.Nombre

            ' Recalcular runs only after mregFP and mregFra hold the new client and payment data.
            Recalcular()
            mFichaChange = True

            ' Errors from releasing the adapter and dataset are caught and ignored, so cleanup
            ' never interrupts the pick.
            Try
                dsFP.Tables.Clear()
                daFP.Dispose()
                dsFP.Dispose()

            Catch ex

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Runs before any detail cell enters edit mode. Setting e.Cancel keeps the cell unchanged.
    ''' </summary>
    Private Sub dgvDetalles_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit

        '-->Comprobamos que la linea NO sea de un Albaran
        If ValCDbl(dgvDetalles.Item("Alb_Id", e.RowIndex).Value) > 0 Then
            MsgBox("La Linea de Detalle pertenece a un Albaran y no se puede Modificar" & vbCrLf & vbCrLf & _
                   "Vaya a Albaranes para poder modificarlo.", MsgBoxStyle.OkOnly, "")
            e.Cancel = True
            Exit Sub
        End If

        Dim tipotxt As String = dgvDetalles.Columns(e.ColumnIndex).Name
        Dim bNum As Boolean
        Dim strValor As String

        Select Case tipotxt
            Case "Unidades", "Precio", "Dto"
                bNum = True
            Case Else
                bNum = False
        End Select

        If bNum Then
            ' Quantity, price and discount are blocked on lines whose family is "TEXT" or blank,
            ' so only lines with a real family take numbers.
            If dgvDetalles.Item("Fam", e.RowIndex).Value = "TEXT" Or Trim(dgvDetalles.Item("Fam", e.RowIndex).Value) = "" Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        '-->Comprobamos si es la ultima fila
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("LineaFra").Value = dgvDetalles.RowCount
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Doc").Value = "T"
        End If

        Select Case tipotxt
            Case "Unidades", "Precio", "Dto"
                bNum = True
            Case Else
                bNum = False
        End Select

        If bNum Then
            ' A blank numeric cell is left as is.
            If Trim(dgvDetalles.Item(e.ColumnIndex, e.RowIndex).Value) = "" Then
            Else
                Dim dblValor As Double
                dblValor = Convert.ToDouble(dgvDetalles.Item(e.ColumnIndex, e.RowIndex).Value)
                strValor = Format(dblValor, "###0.00")
                dgvDetalles.Item(e.ColumnIndex, e.RowIndex).Value = strValor
            End If
        End If

        ' The invoice is marked changed as soon as editing starts, even if the value ends up the
        ' same.
        mFichaChange = True

        Exit Sub
    End Sub

End Class
