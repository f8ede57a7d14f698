' Maintains the Familias table through a two-tab form: a read-only grid bound to the table's
' DefaultView for browsing and filtering, and a card where one family's name is edited. Rows come
' in through an OLE DB adapter whose insert, update and delete commands are built from its SELECT,
' and every save or delete writes through that adapter and refills the table. The toolbar, tab
' change, close and key handlers share the flags mFichaChange and mFichaNew and the last loaded
' key in mAntReg. MostrarDatos fills the card, BorrarDatos opens a blank one, and GuardarDatos and
' EliminarDatos write back. When Tag is "Salir", the form closes once a row is chosen.
Imports System.Data.OleDb

Public Class frmFraFichaFam

    ''' <summary>
    ''' Holds the single Familias table; grid row indexes are used throughout as indexes into its
    ''' DefaultView, the view the grid is bound to.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Shared by Load, GuardarDatos and EliminarDatos for every read and write.
    ''' </summary>
    Private daFicha As OleDbDataAdapter

    ''' <summary>
    ''' mAntReg is the Fam_Id shown in the card, or -1 when the card must be reloaded. mFichaChange
    ''' marks unsaved keystrokes, and mFichaNew marks a card that will be inserted rather than
    ''' updated. mColumFiltro is the grid column index the find box filters on.
    ''' </summary>
    Private mAntReg As Long, mFichaChange As Boolean, mFichaNew As Boolean, mColumFiltro As Integer
    ''' <summary>
    ''' Set to 0 at load and read by the tab handler before it loads the card.
    ''' </summary>
    Private mAntTab As Long

    ''' <summary>
    ''' Closing with unsaved edits asks to save; answering No closes and drops them.
    ''' </summary>
    Private Sub frmFraFichaFam_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call GuardarDatos()
                ' A save that fails keeps the form open with the edits.
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        Me.Dispose()

    End Sub

    Private Sub frmFraFichaFam_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim instruccionSql As String
        Dim comandoBuilder As OleDbCommandBuilder

        pnlFind.Visible = False

        'crear un DataSet 
        instruccionSql = "SELECT * FROM Familias"

        daFicha = New OleDbDataAdapter(instruccionSql, modSyroRex.ConexionConBD)

        'Llenar las propiedades .InsertCommand, .UpdateCommand y .DeleteCommand
        comandoBuilder = New OleDbCommandBuilder(daFicha)
        ' The builder derives the three commands from the SELECT; they are taken here so the
        ' adapter holds them before any Update.
        daFicha.UpdateCommand = comandoBuilder.GetUpdateCommand
        daFicha.InsertCommand = comandoBuilder.GetInsertCommand
        daFicha.DeleteCommand = comandoBuilder.GetDeleteCommand

        dsBase = New DataSet

        ' Bringing the primary key into the DataTable before the first Fill lets later Fill calls
        ' match rows by key instead of appending copies.
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daFicha.FillSchema(dsBase, SchemaType.Source, "Familias")
        daFicha.Fill(dsBase, "Familias")

        'asignar el DataSet como origen de datos para la tabla
        dgvList.DataSource = dsBase.Tables("Familias").DefaultView

        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True

        ' To prevent adding/Deleting rows through DataGridView
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False
        ' Only Nombre is shown; Fam_Id stays in its hidden cell, where EliminarDatos reads it.
        dgvList.Columns("Fam_Id").Visible = False
        dgvList.Columns("Nombre").Visible = True
        dgvList.Columns("Nombre").Width = 250
        dgvList.Columns("Nemo").Visible = False

        ' With no rows, CurrentCell stays Nothing and the toolbar navigation does nothing.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        ' The find panel sits over the grid: a 400-wide grid gives a 340-wide panel, a 320-wide
        ' text box and a 315-wide label.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        ' Names are at most 4 characters; Nemo is later taken from their first two.
        txtNombre.MaxLength = 4

        dgvList.AutoGenerateColumns = False
        ' No row is loaded yet, so the first visit to the card reads the current row.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False
        txtFicha.ReadOnly = True
        TabControl1.SelectedIndex = 0
        mAntTab = 0

        ' The form is shown first, since focus can only go to a visible control.
        Me.Show()

        dgvList.Focus()

    End Sub

    ''' <summary>
    ''' Buttons are told apart by their Text, so a renamed button stops matching. Pending edits are
    ''' offered for saving before every button except Eliminar and Guardar, which act on the card
    ''' themselves.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim i As Integer

        If mFichaChange And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Call GuardarDatos()
                ' A save that fails keeps the record and its edits on screen.
                If mFichaChange Then Exit Sub
            End If
            ' Otherwise the flags are cleared, so declined edits are dropped and not asked about
            ' again.
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            ' Inicio and Ultimo do nothing when already at that end; Anterior and Siguiente stop
            ' at the first and last row. Each move goes to column 1 of the target row and reloads
            ' the card, which MostrarDatos skips while the list tab is shown.
            Case "Inicio"
                If Not IsNothing(dgvList.CurrentCell) Then
                    i = dgvList.CurrentCell.RowIndex
                    If i > 0 Then
                        dgvList.CurrentCell = dgvList(1, 0)
                        Call MostrarDatos()
                    End If
                End If
            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    i = dgvList.CurrentCell.RowIndex
                    If i > 0 Then
                        i = i - 1
                        dgvList.CurrentCell = dgvList(1, i)
                        Call MostrarDatos()
                    End If
                End If
            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    i = dgvList.CurrentCell.RowIndex
                    If i < dgvList.RowCount - 1 Then
                        i = i + 1
                        dgvList.CurrentCell = dgvList(1, i)
                        Call MostrarDatos()
                    End If
                End If
            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    i = dgvList.CurrentCell.RowIndex
                    If i < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
                        Call MostrarDatos()
                    End If
                End If
            ' Coming from the list tab, the tab handler first loads the current row; BorrarDatos
            ' then blanks it and marks it new, so the next Guardar inserts.
            Case "Nuevo"
                TabControl1.SelectedIndex = 1
                Call BorrarDatos()
            Case "Guardar"
                Call GuardarDatos()
            Case "Eliminar"
                Call EliminarDatos()
            ' SelectItem marks that a row was chosen; the form closes only when it was opened with
            ' Tag "Salir".
            Case "Aceptar"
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
    ''' Moving to the card loads the current grid row unless a new record is being typed. Moving
    ''' back to the list offers to save and then resets the flags whether or not the save went
    ''' through.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then
                    Call MostrarDatos()
                End If
            End If
        Else
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Call GuardarDatos()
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

    ''' <summary>
    ''' Works like Aceptar: opens the card, marks the row chosen, and closes when Tag is "Salir".
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Dispose()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A right-click on a header opens the find panel for that column; this label shows the column
    ''' Name, while the Space key path shows its HeaderText.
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
    ''' Enter opens the card for the current row, Escape closes with nothing chosen, and Space opens
    ''' the find panel on the current column.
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
                ' Without a current cell, as in an empty grid, the search falls back to the Nombre
                ' column.
                mColumFiltro = dgvList.Columns("Nombre").Index
            End If
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    ''' <summary>
    ''' txtFicha follows the grid, taking the Nombre of each row entered whether or not the card tab
    ''' is shown.
    ''' </summary>
    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter

        txtFicha.Text = ValString(dgvList.Item("Nombre", e.RowIndex).Value, 0, "")

    End Sub

    ''' <summary>
    ''' Does nothing while the list tab is shown. Reloading is skipped when the row's Fam_Id equals
    ''' mAntReg, so a card already on screen is not overwritten. A load or an empty view ends with
    ''' both flags cleared; the early exits leave them as they were.
    ''' </summary>
    Private Sub MostrarDatos()
        If TabControl1.SelectedIndex = 0 Then
            Exit Sub
        End If

        Try
            ' An empty view, whether from no rows or a filter matching none, blanks the card.
            If dsBase.Tables("Familias").DefaultView.Count = 0 Then
                Call BorrarDatos()

            Else
                Dim campos As DataRowView = dsBase.Tables("Familias").DefaultView(dgvList.CurrentCell.RowIndex)
                If mAntReg = campos("Fam_Id") Then
                    Exit Sub
                End If

                regFam.Fam_Id = campos("Fam_Id")
                regFam.Nombre = campos("Nombre")
                regFam.Nemo = campos("Nemo")

                txtNombre.Text = regFam.Nombre

                campos = Nothing
                ' Remembering the key lets the next call see that this row is already shown.
                mAntReg = regFam.Fam_Id
            End If

            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A blank name or an exception leaves mFichaChange set, which FormClosing and the toolbar
    ''' check afterwards to tell that a save failed. MostrarDatos runs at the end either way.
    ''' </summary>
    Private Sub GuardarDatos()
        Dim fila As Integer

        If Not mFichaChange Then
            Exit Sub
        End If
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Familia")
            Exit Sub
        End If

        Try
            regFam.Nombre = txtNombre.Text

            If mFichaNew Then
                Dim campos As DataRowView
                ' Nemo is the first two characters of the name: "ABCD" gives "AB", and a
                ' one-letter name is kept whole. EndEdit commits the new row to the table.
                campos = dsBase.Tables("Familias").DefaultView.AddNew
                campos("Nombre") = regFam.Nombre
                campos("Nemo") = Microsoft.VisualBasic.Left(regFam.Nombre, 2)
                campos.EndEdit()
                campos = Nothing
                ' Points the grid at the view's last row, where the added row is taken to be.
                If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
            Else
                Dim campos As DataRowView
                ' fila keeps the edited row's position so the cursor can return there after the
                ' refill.
                fila = dgvList.CurrentCell.RowIndex
                campos = dsBase.Tables("Familias").DefaultView(dgvList.CurrentCell.RowIndex)
                regFam.Nombre = txtNombre.Text
                campos.BeginEdit()
                campos("Nombre") = regFam.Nombre
                campos("Nemo") = Microsoft.VisualBasic.Left(regFam.Nombre, 2)
                campos.EndEdit()
                campos = Nothing
            End If

            ' Update sends the pending insert, update or delete. Fill then re-reads the table.
            daFicha.Update(dsBase, "Familias")
            ' Emptied before the refill: the saved row kept the key the table gave it, so Fill
            ' added the database's row beside it, and the grid kept blank rows.
            dsBase.Tables("Familias").Clear()
            daFicha.Fill(dsBase, "Familias")
            ' After the refill, a new record is put on the last row and an edited one back on its
            ' old index.
            If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, If(mFichaNew, dgvList.RowCount - 1, fila))

            mFichaChange = False
            mFichaNew = False


        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

        Call MostrarDatos()
    End Sub

    ''' <summary>
    ''' Opens a blank card for a new family. mFichaChange stays False until a key is typed, so an
    ''' untouched blank card is not offered for saving.
    ''' </summary>
    Private Sub BorrarDatos()

        txtNombre.Text = ""
        regFam.Nombre = ""
        regFam.Nemo = ""

        mFichaChange = False
        mFichaNew = True
        SelectItem = False
    End Sub

    ''' <summary>
    ''' Refuses a card still being created, an empty view or grid, and the row whose Fam_Id equals
    ''' regFamdef.Fam_Id. After confirmation the delete is written to the database at once. On error
    ''' the message is shown, the table is refilled and the card reloaded.
    ''' </summary>
    Private Sub EliminarDatos()
        Try
            If mFichaNew Then
                Exit Sub
            End If
            If dsBase.Tables("Familias").DefaultView.Count = 0 Then
                Exit Sub
            End If
            If dgvList.RowCount = 0 Then
                Exit Sub
            End If
            If dgvList("Fam_Id", dgvList.CurrentRow.Index).Value = regFamdef.Fam_Id Then
                MsgBox("Este Concepto es General y no se puede Eliminar.")
                Exit Sub
            End If

            If MsgBox("¿Desea Eliminar la Familia?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            dsBase.Tables("Familias").DefaultView(dgvList.CurrentCell.RowIndex).Delete()
            daFicha.Update(dsBase, "Familias")
            ' Refilled without Clear; the primary key taken at load lets Fill update existing rows
            ' instead of adding copies.
            daFicha.Fill(dsBase, "Familias")

            mFichaChange = False
            mFichaNew = False
            dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            Call MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            daFicha.Fill(dsBase, "Familias")
            Call MostrarDatos()

        End Try

    End Sub

    ''' <summary>
    ''' Selecting everything on entry makes typing replace the whole name.
    ''' </summary>
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        Dim txt As TextBox = sender
        txt.SelectAll()
    End Sub

    ''' <summary>
    ''' Any key, navigation keys included, marks the card changed.
    ''' </summary>
    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' With text selected, a space does not replace the selection: the caret moves to the end and
    ''' the space is dropped. Backspace returns before that check.
    ''' </summary>
    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress
        Dim txt As TextBox = sender
        mFichaChange = True

        'Delete representado por chr(8)
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        If txt.SelectedText.Length > 0 Then
            'Reemplazar selección 
            If e.KeyChar = Convert.ToChar(Keys.Space) Then
                txt.SelectionLength = 0
                txt.SelectionStart = txt.TextLength
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the panel. Enter turns the typed text into a RowFilter on column mColumFiltro
    ''' and closes the panel.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim cad As String

        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                cad = dgvList.Columns(mColumFiltro).Name
                If dsBase.Tables(0).Columns(cad).DataType Is GetType(String) Then
                    ' Empty text clears the filter, so all rows show again.
                    If txtFind.Text = "" Then
                        cad = ""
                    Else
                        ' Text columns match anywhere in the value: typing O'Neil on Nombre gives
                        ' Nombre like '*O''Neil*', with the quote doubled so it stays inside the
                        ' literal.
                        cad = cad & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        cad = ""
                    Else
                        ' Other columns take the text as a comparison: 5 gives Fam_Id = 5, while
                        ' >5 is appended as it stands, giving Fam_Id >5.
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            cad = cad & " = " & txtFind.Text
                        Else
                            cad = cad & " " & txtFind.Text
                        End If
                    End If
                End If
                dsBase.Tables(0).DefaultView.RowFilter = cad
                ' If the expression is invalid, the exception skips these lines, so the old filter
                ' stays, and its message is shown.
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moving focus anywhere else dismisses the search panel without changing the filter.
    ''' </summary>
    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        If pnlFind.Visible Then pnlFind.Hide()
    End Sub
End Class
