Imports System.Data.OleDb
Public Class frmFraFichaIVA
    ''' <summary>
    ''' dsBase holds the single table "Iva". Its DefaultView is the grid's data source, so grid row
    ''' indices and view row indices are used interchangeably throughout, even under a sort or a
    ''' filter.
    ''' </summary>
    Private dsBase As DataSet
    Private daFicha As OleDbDataAdapter
    ''' <summary>
    ''' Iva_Id of the record last loaded into the card, or -1 when none is loaded. MostrarDatos
    ''' skips the reload when the current row has this id.
    ''' </summary>
    Private mAntReg As Long
    ''' <summary>
    ''' Set by any key typed in the card's text boxes and cleared after a load, a successful save or
    ''' a discard. Callers of GuardarDatos read it afterwards: still True means the save did not go
    ''' through.
    ''' </summary>
    Private mFichaChange As Boolean
    ''' <summary>
    ''' True after BorrarDatos, so GuardarDatos adds a row instead of editing the current one, and
    ''' EliminarDatos does nothing.
    ''' </summary>
    Private mFichaNew As Boolean
    ''' <summary>
    ''' Grid column index the find panel filters on. It is set by a right-click on a header or by
    ''' Space in the grid.
    ''' </summary>
    Private mColumFiltro As Integer
    ''' <summary>
    ''' Compared with 0 when the card tab is entered; the shown code assigns it only at load.
    ''' </summary>
    Private mAntTab As Long
    Private Sub frmFraFichaIVA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No lets the form close and drops the edits.
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                ' A save that fails keeps the form open with the edits.
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaIVA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str_Select As String
        Dim ocb As OleDbCommandBuilder
        pnlFind.Visible = False
        str_Select = "SELECT * FROM Iva"
        daFicha = New OleDbDataAdapter(str_Select, ConexionConBD)
        ' Update, insert and delete commands are derived from the single-table SELECT, so each one
        ' is keyed on the table's primary key.
        ocb = New OleDbCommandBuilder(daFicha)
        daFicha.UpdateCommand = ocb.GetUpdateCommand
        daFicha.InsertCommand = ocb.GetInsertCommand
        daFicha.DeleteCommand = ocb.GetDeleteCommand

        dsBase = New DataSet
        ' AddWithKey together with FillSchema brings the primary key into the DataTable. Fill then
        ' merges rows by key instead of appending duplicates.
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daFicha.FillSchema(dsBase, SchemaType.Source, "Iva")
        daFicha.Fill(dsBase, "Iva")

        dgvList.DataSource = dsBase.Tables("Iva").DefaultView
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        ' Navigation addresses grid column index 1. That column must stay visible, because making
        ' a hidden cell the CurrentCell throws.
        dgvList.Columns("Iva_Id").Visible = False

        dgvList.Columns("Nombre").Visible = True
        dgvList.Columns("Nombre").Width = 250

        dgvList.Columns("Iva").Visible = True
        dgvList.Columns("Iva").HeaderText = "Iva"
        ' Shows two decimals, e.g. 21 as 21.00 and 5.2 as 5.20.
        dgvList.Columns("Iva").DefaultCellStyle.Format = "##0.00"
        dgvList.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        dgvList.Columns("Rec").Visible = True
        dgvList.Columns("Rec").HeaderText = "Rec Equiv"
        dgvList.Columns("Rec").DefaultCellStyle.Format = "##0.00"
        dgvList.Columns("Rec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' On an empty table CurrentCell stays Nothing; the navigation buttons check for that
        ' before using it.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If
        ' The find panel overlays the upper part of the grid. The text box and label widths follow
        ' the panel's width.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60

        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25

        txtFind.Left = 10
        lblFind.Left = 15

        txtNombre.MaxLength = 25

        dgvList.AutoGenerateColumns = False
        ' Starting state: no record loaded, nothing edited, no pick made and the list tab showing.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False
        txtFicha.ReadOnly = True
        TabControl1.SelectedIndex = 0

        mAntTab = 0

        Me.Show()

        dgvList.Focus()
    End Sub

    ''' <summary>
    ''' Buttons are told apart by their Text, so renaming a button's caption silently disables its
    ''' case.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim fila As Integer

        ' Eliminar and Guardar are left out because they act on the pending edits themselves.
        ' Answering No discards the edits.
        If mFichaChange And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                ' A save that fails keeps the record and its edits on screen.
                If mFichaChange Then Exit Sub
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            ' The four navigation cases move CurrentCell within 0..RowCount-1 and then call
            ' MostrarDatos, which only fills the card when the card tab is showing. For example,
            ' with 5 rows and row 4 current, Siguiente does nothing.
            Case "Inicio"
                If Not IsNothing(dgvList.CurrentCell) Then
                    fila = dgvList.CurrentCell.RowIndex
                    If fila > 0 Then
                        dgvList.CurrentCell = dgvList(1, 0)
                        MostrarDatos()
                    End If
                End If
            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    fila = dgvList.CurrentCell.RowIndex
                    If fila > 0 Then
                        fila = fila - 1
                        dgvList.CurrentCell = dgvList(1, fila)
                        MostrarDatos()
                    End If
                End If
            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    fila = dgvList.CurrentCell.RowIndex
                    If fila < dgvList.RowCount - 1 Then
                        fila = fila + 1
                        dgvList.CurrentCell = dgvList(1, fila)
                        MostrarDatos()
                    End If
                End If
            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    fila = dgvList.CurrentCell.RowIndex
                    If fila < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If
            Case "Nuevo"
                ' Switching tabs first may load the current row, because mFichaNew is still False.
                ' BorrarDatos then empties the card and marks it as new.
                TabControl1.SelectedIndex = 1
                BorrarDatos()
            Case "Guardar"
                GuardarDatos()
            Case "Eliminar"
                EliminarDatos()
            Case "Aceptar"
                TabControl1.SelectedIndex = 1
                ' A Tag of "Salir" marks the form as opened to pick a rate. SelectItem is left
                ' True and the form closes.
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

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Entering the card loads the current row unless a new record is being typed. Returning to
        ' the list offers to save and then drops any unsaved edits.
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then
                    MostrarDatos()
                End If
            End If
        Else
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If
            End If
            mFichaChange = False
            mFichaNew = False
            ' The card is read again on the next visit, so what was left in it unsaved is not
            ' taken for the row's data.
            mAntReg = -1
            dgvList.Focus()
        End If
    End Sub

    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        ' Opens the card on the double-clicked row and, for a form opened to pick, closes it with
        ' SelectItem True.
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Dispose()
            Me.Close()
        End If
    End Sub

    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvList.ColumnHeaderMouseClick
        ' A right-click on a header opens the find panel for that column. The label shows the
        ' column's Name, while Space shows its HeaderText.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns.Item(mColumFiltro).Name
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        ' Enter opens the card, Escape closes the form with SelectItem False, and Space opens the
        ' find panel on the current column (or on Nombre when there is no current cell).
        If e.KeyCode = Keys.Enter Then
            ' The grid moves its current row down after this key; it is put back on the row the card
            ' shows, so Guardar and Eliminar act on that row.
            Dim fila As Integer = dgvList.CurrentCellAddress.Y
            ' The move back is skipped for a form opened to pick, since that form is closing.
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
                mColumFiltro = dgvList.Columns("Nombre").Index
            End If
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        ' Runs on every row change, including the first row set at load, so txtFicha always names
        ' the row being entered.
        txtFicha.Text = ValString(dgvList("Nombre", e.RowIndex).Value, 0, "")
    End Sub

    ''' <summary>
    ''' Copies the view row under the grid's current cell into regIva and the card's text boxes. It
    ''' does nothing while the list tab is showing.
    ''' </summary>
    Private Sub MostrarDatos()
        Dim drv As DataRowView
        If TabControl1.SelectedIndex = 0 Then
            Return
        End If

        Try
            ' An empty view clears the card. The flag reset below then overrides the mFichaNew =
            ' True that BorrarDatos sets.
            If dsBase.Tables("Iva").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                drv = dsBase.Tables("Iva").DefaultView(dgvList.CurrentCell.RowIndex)
                ' The record on screen is not reloaded; mAntReg is -1 at first and after a return
                ' to the list, so a visit from the list always loads.
                If mAntReg = drv.Item("Iva_Id") Then
                    Return
                End If

                regIva.Iva_Id = drv.Item("Iva_Id")
                regIva.Nombre = drv.Item("Nombre")
                regIva.Iva = drv.Item("Iva")
                regIva.Rec = drv.Item("Rec")

                txtNombre.Text = regIva.Nombre
                txtIva.Text = regIva.Iva
                txtRec.Text = regIva.Rec

                drv = Nothing
                mAntReg = regIva.Iva_Id
            End If
            ' A load discards the change and new-record state; an exception skips this, and the
            ' flags keep their values.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the three boxes, writes them into the view row (new or current), sends the change
    ''' with daFicha.Update, reloads the table and puts the grid back on the saved row.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim drv As DataRowView
        Dim fila As Integer
        If mFichaChange = False Then
            Return
        End If

        ' Each validation failure returns with mFichaChange still True, which callers read as a
        ' failed save.
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Iva")
            Return
        End If
        If txtIva.Text.Trim = "" Then
            MsgBox("Debe introducir el % de Iva")
            Return
        End If
        If txtRec.Text.Trim = "" Then
            MsgBox("Debe introducir el % de Recargo de Equivalencia")
            Return
        End If

        Try
            regIva.Nombre = txtNombre.Text
            regIva.Iva = ValCDbl(txtIva.Text)
            regIva.Rec = ValCDbl(txtRec.Text)

            If mFichaNew Then
                drv = dsBase.Tables("Iva").DefaultView.AddNew()
                drv.Item("Nombre") = regIva.Nombre
                drv.Item("Iva") = regIva.Iva
                drv.Item("Rec") = regIva.Rec
                drv.EndEdit()
                drv = Nothing
                If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
            Else
                ' fila keeps the grid position so the same row can be reselected after the refill.
                ' A new row is sought at the grid's last row instead.
                fila = dgvList.CurrentCell.RowIndex
                drv = dsBase.Tables("Iva").DefaultView(dgvList.CurrentCell.RowIndex)
                drv.BeginEdit()
                drv.Item("Nombre") = regIva.Nombre
                drv.Item("Iva") = regIva.Iva
                drv.Item("Rec") = regIva.Rec
                drv.EndEdit()
                drv = Nothing
            End If

            daFicha.Update(dsBase, "Iva")
            ' Emptied before the refill: the saved row kept the key the table gave it, so Fill
            ' added the database's row beside it, and the grid kept blank rows.
            dsBase.Tables("Iva").Clear()
            daFicha.Fill(dsBase, "Iva")
            If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, If(mFichaNew, dgvList.RowCount - 1, fila))
            ' Reached only when Update and Fill succeed. On an exception both flags stay as they
            ' were, so the caller keeps the card.
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' After saving an existing row, mAntReg still equals its Iva_Id, so the card keeps the
        ' text just saved. After a new row, its id differs and the card loads the refreshed
        ' values.
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Empties the card and sets mFichaNew, so the next save inserts a row. Iva and Rec start at
    ''' "0".
    ''' </summary>
    Private Sub BorrarDatos()
        txtNombre.Text = ""
        txtIva.Text = 0
        txtRec.Text = 0
        regIva.Nombre = ""
        regIva.Iva = 0
        regIva.Rec = 0
        mFichaChange = False
        mFichaNew = True
        SelectItem = False
    End Sub

    Private Sub EliminarDatos()
        Try
            ' Nothing is deleted while a new record is being typed, while the view or grid is
            ' empty, or for the record whose id matches regIvadef.Iva_Id.
            If mFichaNew Then
                Return
            End If
            If dsBase.Tables("Iva").DefaultView.Count = 0 Then
                Return
            End If
            If dgvList.RowCount = 0 Then
                Return
            End If
            ' Compares the hidden Iva_Id of the grid's current row, not the card's loaded record.
            If dgvList.Item("Iva_Id", dgvList.CurrentRow.Index).Value = regIvadef.Iva_Id Then
                MsgBox("Este Concepto es General y no se puede Eliminar.")
                Return
            End If

            If MsgBox("¿Desea Eliminar el Tipo de Iva?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Return
            End If
            ' Delete only marks the row; Update sends the DELETE, and Fill refreshes the table
            ' afterwards.
            dsBase.Tables("Iva").DefaultView(dgvList.CurrentCell.RowIndex).Delete()
            daFicha.Update(dsBase, "Iva")
            daFicha.Fill(dsBase, "Iva")
            mFichaChange = False
            mFichaNew = False
            ' The grid's current cell has moved to a neighbouring row. Its id differs from
            ' mAntReg, so MostrarDatos loads it into the card.
            dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            MostrarDatos()

        Catch ex As Exception
            ' On failure the message is shown, the table is refilled and the card reloaded.
            MsgBox(ex.Message)
            daFicha.Fill(dsBase, "Iva")
            MostrarDatos()
        End Try

    End Sub

    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus, txtIva.GotFocus, txtRec.GotFocus
        Dim txt As TextBox = DirectCast(sender, TextBox)
        ' Selecting all on entry makes the first typed key replace the whole value.
        txt.SelectAll()
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown, txtIva.KeyDown, txtRec.KeyDown
        ' Any key, including arrows and Tab, marks the card as changed.
        mFichaChange = True
    End Sub

    Private Sub txtNombre_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress, txtIva.KeyPress, txtRec.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        Dim listaCar As String
        Dim index As Integer
        ' Any character key marks the card changed; backspace is let through without further
        ' checks.
        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Return
        End If

        'Se selecciona algo del texto
        If txt.SelectedText.Length > 0 Then
            'Quiere Sustituirlo por un espacio
            If e.KeyChar = Convert.ToChar(Keys.Space) Then
                ' Space over a selection does not replace it: the caret goes to the end and the
                ' space is dropped. This applies to all three boxes.
                txt.SelectionLength = 0
                txt.SelectionStart = txt.TextLength
                e.Handled = True
                Return
            End If
        End If

        Select Case txt.Name
            Case "txtIva", "txtRec"
                ' Space toggles the numeric boxes: text starting with "0" becomes empty, anything
                ' else becomes "0". For example "0" becomes "" and "21" becomes "0".
                If e.KeyChar = Convert.ToChar(Keys.Space) Then
                    If txt.Text.StartsWith("0") Then
                        txt.Text = ""
                    Else
                        txt.Text = "0"
                    End If
                    e.Handled = True
                    Return
                End If

                listaCar = "1234567890.,"
                ' Only digits and the two separators get through, so a minus sign, for example, is
                ' refused.
                If listaCar.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If

                ' A comma is typed as a dot. If a dot is already present the caret jumps to it
                ' instead of adding a second one; for example, typing "," in "21.5" moves the
                ' caret before the dot.
                If e.KeyChar = "," Or e.KeyChar = "." Then
                    e.KeyChar = "."
                    index = txt.Text.IndexOf(e.KeyChar)
                    If index >= 0 Then
                        txt.SelectionStart = index
                        e.Handled = True
                    End If
                End If
        End Select
    End Sub

    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.LostFocus, txtIva.LostFocus, txtRec.LostFocus
        Dim txt As TextBox = DirectCast(sender, TextBox)
        txt.SelectionLength = 0
        Select Case txt.Name
            Case "txtIva", "txtRec"
                ' An emptied Iva or Rec box is put back to "0" when it loses focus.
                If txt.Text.Trim = "" Then
                    txt.Text = "0"
                End If
        End Select
    End Sub

    Private Sub txtFind_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strFiltro As String
        ' Escape hides the panel and keeps the current filter. Enter builds a RowFilter for the
        ' chosen column, and empty text removes the filter.
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                strFiltro = dgvList.Columns(mColumFiltro).Name
                If dsBase.Tables(0).Columns(strFiltro).DataType Is GetType(System.String) Then
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        ' Text columns use LIKE with wildcards on both sides and doubled quotes.
                        ' For example, "Gen" on Nombre gives "Nombre like '*Gen*'".
                        strFiltro = strFiltro & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        ' For numeric columns a plain number becomes an equality, e.g. "21" gives
                        ' "Iva = 21". Text containing =, < or > is appended as typed, e.g. ">10"
                        ' gives "Iva >10".
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            strFiltro = strFiltro & " = " & txtFind.Text
                        Else
                            strFiltro = strFiltro & " " & txtFind.Text
                        End If
                    End If
                End If
                ' Tables(0).DefaultView is the grid's data source, so the filter shows
                ' immediately; an invalid expression throws, its message is shown, and the
                ' previous filter stays in place.
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' Leaving the find box hides the panel without applying what was typed.
        If pnlFind.Visible Then
            pnlFind.Hide()
        End If
    End Sub

End Class
