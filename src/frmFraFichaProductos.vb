' Maintains the product table through a two-tab form: a read-only grid of products joined with
' their family and VAT names, and a card for editing one product. Two adapters share one DataSet.
' The joined query fills "CoProductos" for display, and a single-table adapter with generated
' commands fills "Productos" and writes every insert, update and delete. MostrarDatos copies the
' current grid row into regProd, regIva, regFam and the text boxes. GuardarDatos and EliminarDatos
' change Productos, push it to the database, then refill both tables and rebind the grid. When Tag
' is "Salir" the form also works as a picker: choosing a row sets SelectItem and closes the form.
Imports System.Data.OleDb

Public Class frmFraFichaProductos
    ''' <summary>
    ''' Holds both "CoProductos", whose DefaultView the grid shows and the find panel filters, and
    ''' "Productos", the only table written back.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Gets only a select command, so it is used to fill CoProductos and never to save.
    ''' </summary>
    Private daFicha As OleDb.OleDbDataAdapter
    Private daProd As OleDb.OleDbDataAdapter
    Private strSQL As String
    ''' <summary>
    ''' Prod_Id of the product last loaded into the card; -1 means none, which forces the next
    ''' MostrarDatos to reload.
    ''' </summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any key in a card text box or by a pick from the list buttons; cleared after a save,
    ''' a reload or a discard.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True after BorrarDatos. It makes GuardarDatos insert instead of update, and makes
    ''' EliminarDatos do nothing.
    ''' </summary>
    Private mFichaNew As Boolean
    ''' <summary>
    ''' Index of the grid column the find panel filters on.
    ''' </summary>
    Private mColumFiltro As Integer
    ''' <summary>
    ''' Set to 0 at load; TabControl1_SelectedIndexChanged checks it before loading the card.
    ''' </summary>
    Private mAntTab As Long

    ''' <summary>
    ''' Offers to save pending edits before the form closes.
    ''' </summary>
    Private Sub frmFraFichaProductos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = vbYes Then
                GuardarDatos()
                ' A save that fails keeps the form open with the edits.
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        ' Reached when nothing was pending, the user answered No, or the save succeeded.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Builds both adapters, fills both tables, sets up the grid and find panel, and resets the
    ''' record state.
    ''' </summary>
    Private Sub frmFraFichaProductos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dc As System.Data.OleDb.OleDbCommandBuilder
        Dim vColumn As DataGridViewColumn

        pnlFind.Visible = False

        ' The aliases FamNombre and ProdNombre keep the two Nombre columns apart. ProdIva_Id and
        ' ProdFam_Id carry the product's own keys next to the joined Iva_Id and Fam_Id.
        strSQL = "SELECT Familias.Fam_Id,Familias.Nombre AS FamNombre,Familias.Nemo,Productos.Prod_Id,Productos.Codigo,Productos.Nombre AS ProdNombre,Productos.Unidades,Productos.Precio,Productos.Dto,Iva.Iva_Id,Iva.Iva,Productos.Iva_Id AS ProdIva_Id,Productos.Fam_Id AS ProdFam_Id"
        strSQL = strSQL & " FROM Familias INNER JOIN"
        strSQL = strSQL & " (Productos INNER JOIN Iva"
        strSQL = strSQL & " ON Productos.Iva_Id = Iva.Iva_Id)"
        strSQL = strSQL & " ON Familias.Fam_Id = Productos.Fam_Id"
        strSQL = strSQL & " ORDER BY Productos.Nombre;"
        daFicha = New OleDb.OleDbDataAdapter(strSQL, ConexionConBD)

        strSQL = "SELECT * FROM Productos"
        daProd = New OleDb.OleDbDataAdapter(strSQL, ConexionConBD)
        ' The command builder derives update, insert and delete statements from this single-table
        ' SELECT. Update and delete need Productos to have a primary key.
        dc = New OleDb.OleDbCommandBuilder(daProd)
        daProd.UpdateCommand = dc.GetUpdateCommand()
        daProd.InsertCommand = dc.GetInsertCommand()
        daProd.DeleteCommand = dc.GetDeleteCommand()
        dsBase = New DataSet

        ' With AddWithKey the tables get their primary keys. A later Fill into a table that is not
        ' cleared then updates rows by key instead of adding duplicates.
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daFicha.FillSchema(dsBase, SchemaType.Source)
        daFicha.Fill(dsBase, "CoProductos")
        daProd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daProd.FillSchema(dsBase, SchemaType.Source)
        daProd.Fill(dsBase, "Productos")

        dgvList.DataSource = dsBase.Tables("CoProductos").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' All columns are hidden first, so only the four below show, in their query order.
        For Each vColumn In dgvList.Columns
            vColumn.Visible = False
        Next

        dgvList.Columns("FamNombre").Visible = True
        dgvList.Columns("FamNombre").HeaderText = "Familia"

        dgvList.Columns("Codigo").Visible = True

        dgvList.Columns("ProdNombre").Visible = True
        dgvList.Columns("ProdNombre").HeaderText = "Concepto"
        dgvList.Columns("ProdNombre").Width = 250

        dgvList.Columns("Precio").Visible = True
        dgvList.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvList.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"

        ' Puts the current cell on row 0 so the first card shown is the first product.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Codigo", 0)
        End If

        ' Lays the find panel over the grid, with its label and text box sized to fit.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        ' Matches the nine-character code check in GuardarDatos.
        txtCodigo.MaxLength = 9
        txtNombre.MaxLength = 50

        ' Turned off only after the first bind has built the columns, so later reassignments of
        ' DataSource keep the visibility and header settings made above.
        dgvList.AutoGenerateColumns = False

        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False
        txtFicha.ReadOnly = True

        ToolTipListFam.SetToolTip(btnListFamilias, "Listado de Familias")
        ToolTipListIva.SetToolTip(btnListIva, "Listado de Iva")

        TabControl1.SelectedIndex = 0
        mAntTab = 0
        ' The form is shown before the focus call, because focus cannot go to a control on a
        ' hidden form.
        Me.Show()
        dgvList.Focus()
    End Sub

    ''' <summary>
    ''' Dispatches on the button's Text. Navigation moves the current cell to column 1 of the target
    ''' row, which is FamNombre, a visible column; a hidden cell cannot be made current. It then
    ''' calls MostrarDatos, which does nothing while the list tab is showing.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim vFila As Integer
        ' Guardar and Eliminar skip the prompt. For other buttons a No clears both flags and drops
        ' the pending edits; a Yes whose save fails stays on the record.
        If mFichaChange And (e.ClickedItem.Text <> "Eliminar") And (e.ClickedItem.Text <> "Guardar") Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = vbYes Then
                GuardarDatos()
                ' A save that fails keeps the record and its edits on screen.
                If mFichaChange Then Exit Sub
            End If
            mFichaChange = False
            mFichaNew = False
        End If
        Select Case e.ClickedItem.Text
            Case "Inicio"
                If Not IsNothing(dgvList.CurrentCell) Then
                    vFila = dgvList.CurrentCell.RowIndex
                    ' Only moves when not already on the first row.
                    If vFila > 0 Then
                        dgvList.CurrentCell = dgvList.Item(1, 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    vFila = dgvList.CurrentCell.RowIndex
                    If vFila > 0 Then
                        vFila = vFila - 1
                        dgvList.CurrentCell = dgvList.Item(1, vFila)
                        MostrarDatos()
                    End If
                End If

            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    vFila = dgvList.CurrentCell.RowIndex
                    If vFila < dgvList.RowCount - 1 Then
                        vFila = vFila + 1
                        dgvList.CurrentCell = dgvList.Item(1, vFila)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    vFila = dgvList.CurrentCell.RowIndex
                    ' Only moves when not already on the last row.
                    If vFila < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList.Item(1, dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Nuevo"
                ' Switching to the card fires TabControl1_SelectedIndexChanged before BorrarDatos
                ' empties the card and sets mFichaNew.
                TabControl1.SelectedIndex = 1
                BorrarDatos()

            Case "Guardar"
                GuardarDatos()

            Case "Eliminar"
                EliminarDatos()

            Case "Aceptar"
                ' In picker mode (Tag "Salir") the form closes with SelectItem True, leaving the
                ' chosen product in regProd for the caller.
                TabControl1.SelectedIndex = 1
                SelectItem = True
                If Me.Tag = "Salir" Then
                    Me.Close()
                End If

            Case "Salir"
                SelectItem = False
                Me.Close()

        End Select

        dgvList.Focus()
    End Sub

    ''' <summary>
    ''' Entering the card loads the current row unless a new record is being typed. Going back to
    ''' the list offers a save, then drops the pending state.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then
                    MostrarDatos()
                End If
            End If
        Else
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = vbYes Then
                    GuardarDatos()
                End If
            End If
            ' Unlike ToolStrip1_ItemClicked, the flags are cleared whatever the save's outcome.
            mFichaChange = False
            mFichaNew = False
            ' The card is read again on the next visit, so what was left in it unsaved is not
            ' taken for the row's data.
            mAntReg = -1
            dgvList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same effect as the Aceptar button.
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A right click on a header opens the find panel for that column. The label shows the column's
    ''' Name here, but its HeaderText when opened with Space.
    ''' </summary>
    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvList.ColumnHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).Name
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter opens the card, or picks the row in picker mode. Escape closes with no pick. Space
    ''' opens the find panel on the current column, or on Codigo when no cell is current.
    ''' </summary>
    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The grid moves its current row down after this key; it is put back on the row the card
            ' shows, so Guardar and Eliminar act on that row.
            Dim fila As Integer = dgvList.CurrentCellAddress.Y
            If fila >= 0 And Me.Tag <> "Salir" Then BeginInvoke(New MethodInvoker(Sub() dgvList.CurrentCell = dgvList(1, fila)))
            TabControl1.SelectedIndex = 1
            SelectItem = True
            If Me.Tag = "Salir" Then
                Me.Close()
            End If
        End If
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Me.Close()
        End If
        If e.KeyCode = Keys.Space Then
            If Not IsNothing(dgvList.CurrentCell) Then
                mColumFiltro = dgvList.CurrentCell.ColumnIndex
            Else
                mColumFiltro = dgvList.Columns("Codigo").Index
            End If
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        ' Puts the product's code and name into the card's title box as "code - name". For
        ' example, code 000000123 with name Tornillo gives "000000123 - Tornillo".
        txtFicha.Text = ValString(dgvList("Codigo", e.RowIndex).Value, 0, "") & " - " & ValString(dgvList("ProdNombre", e.RowIndex).Value, 0, "")
    End Sub

    ''' <summary>
    ''' Copies the grid's current row into the shared records and the card.
    ''' </summary>
    Private Sub MostrarDatos()
        If TabControl1.SelectedIndex = 0 Then
            Exit Sub
        End If
        Try
            ' An empty view empties the card. The reset below still runs afterward, so mFichaNew
            ' ends False even though BorrarDatos set it.
            If dsBase.Tables("CoProductos").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                ' Grid rows and DefaultView items share one order because the grid is bound to
                ' that view, so the grid's row index picks the same row here.
                Dim vDatos As DataRowView = dsBase.Tables("CoProductos").DefaultView.Item(dgvList.CurrentCell.RowIndex)
                ' The same product is already in the card. Returning here also skips the flag
                ' reset below, so edits typed into the card survive a revisit and stay marked as
                ' pending.
                If mAntReg = vDatos("Prod_Id") Then
                    Exit Sub
                End If
                regProd.Prod_Id = vDatos("Prod_Id")
                regProd.Codigo = vDatos("Codigo")
                regProd.Nombre = vDatos("ProdNombre")
                regProd.Unidades = vDatos("Unidades")
                regProd.Precio = vDatos("Precio")
                regProd.Dto = vDatos("Dto")
                regProd.Iva_Id = vDatos("ProdIva_Id")
                regProd.Iva = vDatos("Iva")
                regProd.Fam_Id = vDatos("ProdFam_Id")
                regProd.FNemo = vDatos("Nemo")
                regProd.FNombre = vDatos("FamNombre")
                ' Seeds regIva and regFam from the product, so an unchanged existing product
                ' passes the family and VAT checks in GuardarDatos.
                regIva.Iva_Id = regProd.Iva_Id
                regIva.Iva = regProd.Iva
                regFam.Fam_Id = regProd.Fam_Id
                regFam.Nombre = regProd.FNombre

                txtCodigo.Text = regProd.Codigo
                txtNombre.Text = regProd.Nombre
                txtFamilia.Text = regProd.FNombre
                txtIva.Text = regProd.Iva
                txtUnidades.Text = regProd.Unidades
                txtPrecio.Text = regProd.Precio
                txtDto.Text = regProd.Dto

                vDatos = Nothing
                mAntReg = regProd.Prod_Id
            End If

            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the card, writes it into Productos as a new or changed row, sends it to the
    ''' database, and refills both tables. Each failed check returns with mFichaChange still set,
    ''' which the callers read as a failed save.
    ''' </summary>
    Private Sub GuardarDatos()
        ' Typing or picking a family or VAT through the list buttons sets mFichaChange.
        If Not mFichaChange Then
            Exit Sub
        End If
        ' The code must be nine characters after trimming. For example, "12345" is rejected.
        If txtCodigo.Text.Trim.Length <> 9 Then
            MsgBox("Codigo incorrecto : Debe tener 9 digitos")
            Exit Sub
        End If
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Producto")
            Exit Sub
        End If

        ' A Fam_Id or Iva_Id of 0 is what BorrarDatos leaves, so it means nothing has been chosen
        ' yet.
        If regFam.Fam_Id = 0 Then
            MsgBox("Debe seleccionar una Familia")
            Exit Sub
        End If

        If regIva.Iva_Id = 0 Then
            MsgBox("Debe seleccionar el Iva")
            Exit Sub
        End If

        Dim vCodigo As String
        Dim DvSeek As DataView = Nothing

        Dim drProd As DataRow
        Dim row As DataRow
        Try
            vCodigo = txtCodigo.Text
            ' Duplicates are only looked for when the code differs from the one loaded; for a new
            ' record the loaded code is "". The search runs over the in-memory Productos table,
            ' not the filtered view.
            If regProd.Codigo <> vCodigo Then
                DvSeek = New DataView(dsBase.Tables("Productos"))
                ' LIKE without wildcards matches the whole code, and single quotes are doubled.
                ' For example, O'1 becomes 'O''1'.
                DvSeek.RowFilter = "Codigo like '" & vCodigo.Replace("'", "''") & "'"
                If DvSeek.Count > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & _
                               "Ya existe un Producto con ese Codigo.")
                    DvSeek.Dispose()
                    Exit Sub
                End If
                DvSeek.Dispose()
            End If

            regProd.Codigo = txtCodigo.Text
            regProd.Nombre = txtNombre.Text
            regProd.Unidades = ValCDbl(txtUnidades.Text)
            regProd.Precio = ValCDbl(txtPrecio.Text)
            regProd.Dto = ValCDbl(txtDto.Text)
            regProd.Iva_Id = regIva.Iva_Id
            regProd.Iva = regIva.Iva
            regProd.Fam_Id = regFam.Fam_Id
            regProd.FNemo = ""
            regProd.FNombre = regFam.Nombre

            If mFichaNew Then
                'Inserta el Registro
                drProd = dsBase.Tables("Productos").NewRow()
                drProd("Codigo") = regProd.Codigo
                drProd("Nombre") = regProd.Nombre
                drProd("Unidades") = regProd.Unidades
                drProd("Precio") = regProd.Precio
                drProd("Dto") = regProd.Dto
                drProd("Iva_Id") = regProd.Iva_Id
                drProd("Fam_Id") = regProd.Fam_Id
                dsBase.Tables("Productos").Rows.Add(drProd)
                ' The grid's current cell is moved to the last row before the insert is sent.
                If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList.Item(1, dgvList.RowCount - 1)
                drProd = Nothing
            Else
                ' ElementAt(0) raises an error when no row has this Prod_Id; the Catch below
                ' reports it and leaves the edits pending.
                row = dsBase.Tables("Productos").Select("Prod_Id=" & regProd.Prod_Id).ElementAt(0)
                row.Item("Codigo") = regProd.Codigo
                row.Item("Nombre") = regProd.Nombre
                row.Item("Unidades") = regProd.Unidades
                row.Item("Precio") = regProd.Precio
                row.Item("Dto") = regProd.Dto
                row.Item("Iva_Id") = regProd.Iva_Id
                row.Item("Fam_Id") = regProd.Fam_Id
            End If
            ' Sends the added or modified Productos row through the generated insert or update
            ' command.
            daProd.Update(dsBase, "Productos")

            ' CoProductos is refilled so the joined family and VAT names follow the change. It is
            ' emptied, not replaced: a new table rebound to the grid left the grid without columns.
            dsBase.Tables("CoProductos").Clear()
            ' Productos is refilled without clearing; the key from AddWithKey makes Fill refresh
            ' rows in place.
            daProd.Fill(dsBase, "Productos")
            daFicha.Fill(dsBase, "CoProductos")
            dgvList.DataSource = dsBase.Tables("CoProductos").DefaultView
            ' The refilled grid is put on the saved product.
            For Each fila As DataGridViewRow In dgvList.Rows
                ' Codes were checked to be unique, so at most one row should match.
                If fila.Cells("Codigo").Value = regProd.Codigo Then dgvList.CurrentCell = fila.Cells(1)
            Next

            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Runs whether the save succeeded or failed.
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Empties the card and the shared records and enters new-record mode, so the next GuardarDatos
    ''' inserts and asks for a family and VAT.
    ''' </summary>
    Private Sub BorrarDatos()
        txtCodigo.Text = ""
        txtNombre.Text = ""
        txtFamilia.Text = ""
        txtIva.Text = ""
        txtUnidades.Text = 0
        txtPrecio.Text = 0
        txtDto.Text = 0

        regProd.Prod_Id = 0
        regProd.Codigo = ""
        regProd.Nombre = ""
        regProd.Unidades = 0
        regProd.Precio = 0
        regProd.Dto = 0
        regProd.Iva_Id = 0
        regProd.Iva = 0
        regProd.Fam_Id = 0
        regProd.FNemo = ""
        regProd.FNombre = ""
        regIva.Iva_Id = 0
        regIva.Iva = 0
        regFam.Fam_Id = 0
        regFam.Nemo = ""
        regFam.Nombre = ""

        mFichaChange = False
        mFichaNew = True
        SelectItem = False
        txtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the product on the grid's current row after confirmation, then refills both tables.
    ''' </summary>
    Private Sub EliminarDatos()
        Dim vRow As DataRow
        Try
            If mFichaNew Then
                Exit Sub
            End If
            If dsBase.Tables("Productos").Rows.Count = 0 Then
                Exit Sub
            End If
            If dgvList.RowCount = 0 Then
                Exit Sub
            End If

            ' The product whose Prod_Id equals regProddef.Prod_Id is refused.
            If dgvList("Prod_Id", dgvList.CurrentRow.Index).Value = regProddef.Prod_Id Then
                MsgBox("Este Concepto es General y no se puede Eliminar.")
                Exit Sub
            End If

            If MsgBox("¿Desea Eliminar el Producto?", MsgBoxStyle.YesNo, "") = vbNo Then
                Exit Sub
            End If

            regProd.Prod_Id = dgvList("Prod_Id", dgvList.CurrentCell.RowIndex).Value

            ' Marks the matching Productos row deleted; Update then sends the generated DELETE.
            vRow = dsBase.Tables("Productos").Select("Prod_Id=" & regProd.Prod_Id).ElementAt(0)
            vRow.Delete()
            daProd.Update(dsBase, "Productos")

            dsBase.Tables("CoProductos").Clear()
            daProd.Fill(dsBase, "Productos")
            daFicha.Fill(dsBase, "CoProductos")
            dgvList.DataSource = dsBase.Tables("CoProductos").DefaultView

            mFichaChange = False
            mFichaNew = False

            ' Highlights the grid's current row after rebinding.
            If dgvList.RowCount > 0 Then
                dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            End If

            MostrarDatos()
        Catch ex As Exception
            MsgBox(ex.Message)

            ' After a failure both tables are filled again and the card reloaded from them.
            daProd.Fill(dsBase, "Productos")
            daFicha.Fill(dsBase, "CoProductos")

            MostrarDatos()

        End Try
    End Sub

    ''' <summary>
    ''' Selecting all on focus makes typing replace the field's whole value.
    ''' </summary>
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus, txtFamilia.GotFocus, txtIva.GotFocus, txtUnidades.GotFocus, txtPrecio.GotFocus, txtDto.GotFocus, txtCodigo.GotFocus
        Dim vText As TextBox = sender
        vText.SelectAll()
    End Sub

    ''' <summary>
    ''' Any key, navigation keys included, marks the card as changed.
    ''' </summary>
    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown, txtFamilia.KeyDown, txtIva.KeyDown, txtUnidades.KeyDown, txtPrecio.KeyDown, txtDto.KeyDown, txtCodigo.KeyDown
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Filters and reshapes keys for the card fields. Backspace always passes through untouched.
    ''' </summary>
    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress, txtFamilia.KeyPress, txtIva.KeyPress, txtUnidades.KeyPress, txtPrecio.KeyPress, txtDto.KeyPress, txtCodigo.KeyPress
        Dim vText As TextBox = sender
        Dim listaCar As String
        Dim vPos As Integer
        mFichaChange = True

        If Not e.KeyChar = Convert.ToChar(Keys.Back) Then
            If vText.SelectedText.Length > 0 Then
                ' Space over a selection only moves the caret to the end, so the selected text is
                ' not overwritten.
                If e.KeyChar = Convert.ToChar(Keys.Space) Then
                    vText.SelectionLength = 0
                    vText.SelectionStart = vText.TextLength
                    e.Handled = True
                    Exit Sub
                End If
            End If
            Select Case vText.Name
                Case "txtCodigo"
                    If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                        vText.Text = ValCodigo(vText.Text, 9)
                    End If

                ' Numeric fields accept only digits, '.' and ','; other characters are dropped.
                Case "txtUnidades", "txtPrecio", "txtDto"
                    listaCar = "1234567890.,"
                    If listaCar.IndexOf(e.KeyChar) = -1 Then
                        e.Handled = True
                    End If
                    ' Space toggles the field between "0" and empty. For example, "0" becomes ""
                    ' and "15" becomes "0".
                    If e.KeyChar = Convert.ToChar(Keys.Space) Then
                        If vText.Text.StartsWith("0") Then
                            vText.Text = ""
                        Else
                            vText.Text = "0"
                        End If
                        e.Handled = True
                        Exit Sub
                    End If
                    ' A comma is typed as '.'. If the field already has a '.', the caret jumps to
                    ' it instead. For example, ',' in "12.5" moves the caret to index 2.
                    If e.KeyChar = "," Or e.KeyChar = "." Then
                        e.KeyChar = "."
                        vPos = vText.Text.IndexOf(e.KeyChar)
                        If vPos >= 0 Then
                            vText.SelectionStart = vPos
                            e.Handled = True
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection when focus leaves. An empty numeric field is set back to "0".
    ''' </summary>
    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.LostFocus, txtFamilia.LostFocus, txtIva.LostFocus, txtUnidades.LostFocus, txtPrecio.LostFocus, txtDto.LostFocus, txtCodigo.LostFocus
        Dim vText As TextBox = sender
        vText.SelectionLength = 0
        Select Case vText.Name
            Case "txtUnidades", "txtPrecio", "txtDto"
                If vText.Text.Trim = "" Then
                    vText.Text = "0"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows the family list modally. If SelectItem is True afterward, regFam is taken into the
    ''' product and the card, and marked as a change.
    ''' </summary>
    Private Sub btnListFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFamilias.Click
        frmFraListados.Listado = "Familias"
        frmFraListados.ShowDialog()
        If SelectItem Then
            ' Reset so the next list or picker check starts from False.
            SelectItem = False
            regProd.Fam_Id = regFam.Fam_Id
            regProd.FNombre = regFam.Nombre
            txtFamilia.Text = regFam.Nombre
            mFichaChange = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as btnListFamilias_Click, but takes the VAT choice from regIva.
    ''' </summary>
    Private Sub btnListIva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListIva.Click
        frmFraListados.Listado = "Iva"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            regProd.Iva_Id = regIva.Iva_Id
            regProd.Iva = regIva.Iva
            txtIva.Text = regIva.Iva
            mFichaChange = True
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the find panel. Enter turns the typed text into a RowFilter on CoProductos'
    ''' view for the chosen column. Empty text clears the filter.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim vTextWhere As String
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                vTextWhere = dgvList.Columns(mColumFiltro).Name
                ' Text columns get a contains match. For example, "tor" on ProdNombre gives
                ' "ProdNombre like '*tor*'".
                If dsBase.Tables("CoProductos").Columns(vTextWhere).DataType Is GetType(System.String) Then
                    If txtFind.Text = "" Then
                        vTextWhere = ""
                    Else
                        vTextWhere = vTextWhere & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        vTextWhere = ""
                    Else
                        ' Other columns take a plain value as equality, for example "Precio = 10".
                        ' Text holding =, < or > is used as the operator, so ">10" gives "Precio
                        ' >10".
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            vTextWhere = vTextWhere & " = " & txtFind.Text
                        Else
                            vTextWhere = vTextWhere & " " & txtFind.Text
                        End If
                    End If
                End If
                ' An invalid expression raises an error here; the panel then stays open with the
                ' message shown.
                dsBase.Tables("CoProductos").DefaultView.RowFilter = vTextWhere

                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hides the find panel when focus leaves it without Enter or Escape.
    ''' </summary>
    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        If pnlFind.Visible Then
            pnlFind.Hide()
        End If
    End Sub

End Class
