Imports System.Data.OleDb

''' <summary>
''' Maintenance form for FP. It keeps dsBase, the text boxes and regFP in step, and writes through
''' daFicha.
''' </summary>
Public Class frmFraFichaFP

    '-------------------------------------------------------------------------------------------------------------------
    'Tablas a utilizar:  dsBase <- FP
    '-------------------------------------------------------------------------------------------------------------------
    Dim dsBase As DataSet           'Dataset de uso local
    Dim daFicha As OleDbDataAdapter    'Dataadapter para insertar modificar y borrar

    ''' <summary>
    ''' Holds the FP_Id last copied into the form, or -1 for none.
    ''' </summary>
    Dim mAntReg As Long                 'Ultimo registro mostrado   
    Dim mFichaChange As Boolean         'Se han modificado los datos de la ficha ?
    Dim mFichaNew As Boolean            'Se debe insertar un registro nuevo ?    
    ''' <summary>
    ''' A grid column index, used for both the right-click and the Space search.
    ''' </summary>
    Dim mColumFiltro As Integer         'Numero de Columna en el que se permitira filtrar
    Dim mAntTab As Long                 'Utimo Tab seleccionado

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  frmFraFichaFP_FormClosing
    'Objetivo:  Salir del formulario
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub frmFraFichaFP_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mFichaChange = True Then
            ' If validation in GuardarDatos fails, its message shows and the form stays open with
            ' the edits.
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        Me.Dispose()
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  frmFraFichaFP_Load
    'Objetivo:  Inicializaciones de Formularios
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub frmFraFichaFP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim StrSql As String                'Sentencia SQL - Select
        Dim cb As OleDbCommandBuilder       'Generador de Comandos - Delete, Insert, Update
   
        pnlFind.Visible = False

        ' Crear el DataAdapter, utilizando la propiedad SelectCommand 
        StrSql = "SELECT * FROM FP"
        daFicha = New OleDbDataAdapter(StrSql, ConexionConBD)
        ' OleDbCommandBuilder only generates UPDATE and DELETE when the SELECT returns a primary
        ' key or unique column. Without one, GetUpdateCommand throws here.
        cb = New OleDbCommandBuilder(daFicha)

        ' Deduce el resto de sentencias (UPDATE, INSERT, DELETE)
        daFicha.UpdateCommand = cb.GetUpdateCommand()
        daFicha.InsertCommand = cb.GetInsertCommand()
        daFicha.DeleteCommand = cb.GetDeleteCommand()

        ' Muestra el resultado
        dsBase = New DataSet
        ' AddWithKey and FillSchema give the table its primary key. With the key, each later Fill
        ' merges rows by FP_Id, so a refill updates the loaded rows instead of adding a second
        ' copy.
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daFicha.FillSchema(dsBase, SchemaType.Source, "FP")
        daFicha.Fill(dsBase, "FP")
        dgvList.DataSource = dsBase.Tables("FP").DefaultView

        'Formate el Grid
        dgvList.RowHeadersVisible = False
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        'Fije las columnas visibles y anchos
        dgvList.Columns("FP_Id").Visible = False
        dgvList.Columns("Nombre").Width = 250
        dgvList.Columns("Plazos").Width = 75
        dgvList.Columns("Plazos").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvList.Columns("PDias").Width = 75
        dgvList.Columns("PDias").HeaderText = "PPlazos"
        dgvList.Columns("PDias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvList.Columns("MDias").Width = 75
        dgvList.Columns("MDias").HeaderText = "MPlazos"
        dgvList.Columns("MDias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvList.Columns("DM").Width = 25

        'Situarse en la Primera Fila del Grid
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        'Centrar y Dimensionar el Panel de Busqueda
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        ' The sizes follow the grid width. At 520 the panel is 460, txtFind 440 and lblFind 435.
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        'Fije le maximo Largo de lo introducido en Nombre
        txtNombre.MaxLength = 20
        txtDM.MaxLength = 1


        'Inicializaciones
        dgvList.AutoGenerateColumns = False
        ' -1 makes the first MostrarDatos load a record, as long as no FP_Id is -1.
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False

        txtFicha.ReadOnly = True
        TabControl1.SelectedIndex = 0
        mAntTab = 0


        ' The form is shown inside Load so that the grid can take focus. Focus does nothing on a
        ' control that is not visible.
        Me.Show()
        dgvList.Focus()

    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  ToolStrip1_ItemClicked
    'Objetivo:  Controla Las Opciones de la Barra Horizontal de Menus
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Dim xRowNum As Integer      'Linea seleccionada en el Grid

        'Si hay Cambios pregunte si se quieren Guardar
        If mFichaChange And Not e.ClickedItem.Text = "Eliminar" And Not e.ClickedItem.Text = "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                'Si no se han podido Guardar seguir en la Ficha con los Cambios
                If mFichaChange Then Exit Sub
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Inicio"
                'Ponerse en la Primera Fila del Grid
                If Not IsNothing(dgvList.CurrentCell) Then
                    xRowNum = dgvList.CurrentCell.RowIndex
                    If xRowNum > 0 Then
                        ' Column 1 is used, not 0, because a hidden column such as FP_Id cannot
                        ' hold the current cell.
                        dgvList.CurrentCell = dgvList.Item(1, 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                'Ponerse en la Fila Anterior de la Grid
                If Not IsNothing(dgvList.CurrentCell) Then
                    xRowNum = dgvList.CurrentCell.RowIndex
                    If xRowNum > 0 Then
                        xRowNum = xRowNum - 1
                        dgvList.CurrentCell = dgvList.Item(1, xRowNum)
                        MostrarDatos()
                    End If
                End If

            Case "Siguiente"
                'Ponerse en la Fila Siguiente del Grid
                If Not IsNothing(dgvList.CurrentCell) Then
                    xRowNum = dgvList.CurrentCell.RowIndex
                    ' Stops at the last row. Anterior and Inicio likewise stop at the first.
                    If xRowNum < dgvList.RowCount - 1 Then
                        xRowNum = xRowNum + 1
                        dgvList.CurrentCell = dgvList.Item(1, xRowNum)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                'Ponerse en la Ultima Fila del Grid
                If Not IsNothing(dgvList.CurrentCell) Then
                    xRowNum = dgvList.CurrentCell.RowIndex
                    If xRowNum < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList.Item(1, dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            ' The tab changes first, which runs MostrarDatos and loads the current row.
            ' BorrarDatos must come after it so the loaded values are cleared.
            Case "Nuevo"
                TabControl1.SelectedIndex = 1

                BorrarDatos()

            Case "Guardar"
                GuardarDatos()

            Case "Eliminar"
                EliminarDatos()

            Case "Aceptar"
                TabControl1.SelectedIndex = 1
                SelectItem = True
                ' SelectItem is set before Close so that it holds the choice once the form is
                ' gone. A Tag of "Salir" makes selecting also close the form.
                If Me.Tag = "Salir" Then Me.Close()

            Case "Salir"
                SelectItem = False
                Me.Close()

        End Select

        dgvList.Focus()
    End Sub


    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  TabControl1_SelectedIndexChanged
    'Objetivo:  Mostrar Los Datos Correspondientes y Tab Seleccionado 
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            If mAntTab = 0 Then
                If Not mFichaNew Then MostrarDatos()
            End If
        Else
            ' Going back to the list always clears the flags, so answering "No" drops the edits.
            If mFichaChange Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
            ' The card is read again on the next visit, so what was left in it unsaved is not
            ' taken for the row's data.
            mAntReg = -1
            dgvList.Focus()
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  dgvList_CellDoubleClick
    'Objetivo:  Permitir seleccionar un Item del Listado
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Dispose()
            Me.Close()
        End If

    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  dgvList_ColumnHeaderMouseClick
    'Objetivo:  Colocar Filtros a las Columnas
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvList.ColumnHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).Name
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  dgvList_KeyDown
    'Objetivo:  Permitir seleccionar un Item del Listado
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The grid moves its current row down after this key; it is put back on the row the card
            ' shows, so Guardar and Eliminar act on that row.
            Dim fila As Integer = dgvList.CurrentCellAddress.Y
            If fila >= 0 And Me.Tag <> "Salir" Then BeginInvoke(New MethodInvoker(Sub() dgvList.CurrentCell = dgvList(1, fila)))
            TabControl1.SelectedIndex = 1
            SelectItem = True
            If Me.Tag = "Salir" Then Me.Close()
        End If

        ' Escape closes without a selection.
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
            ' Space shows the HeaderText, while a right-click shows the column Name. With no
            ' current cell, the search falls back to Nombre.
            lblFind.Text = "Buscar en Columna : " & dgvList.Columns(mColumFiltro).HeaderText
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If

    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  dgvList_RowEnter
    'Objetivo:  Mostrar Los Datos Correspondientes a la línea seleccionada
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub dgvList_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.RowEnter
        'Pasar los datos pertinentes a la Ficha pequeña
        txtFicha.Text = ValString(dgvList("Nombre", e.RowIndex).Value, 0, "")
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  mostrarDatos
    'Objetivo:  Mostrar los datos correspondientes al Registro seleccionado en el Grid
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub MostrarDatos()
        Dim xFila As DataRowView       'Fila del DataView

        ' The form is only filled while the record tab is shown. On the list tab this does
        ' nothing.
        If TabControl1.SelectedIndex = 0 Then Exit Sub
        Try
            'Validacion - Ha Surgido error pq se ha borrado la ultima linea
            If dsBase.Tables("FP").DefaultView.Count = 0 Then
                BorrarDatos()
                Exit Sub
            End If

            ' Grid row N is taken as row N of the DefaultView. This holds only while the grid
            ' stays bound to that view, and it still holds under RowFilter or a column sort.
            xFila = dsBase.Tables("FP").DefaultView.Item(dgvList.CurrentCell.RowIndex)
            ' The record is skipped when its FP_Id is already on screen. The text boxes and both
            ' flags then stay as they are, unsaved edits included.
            If mAntReg = xFila.Item("FP_Id") Then
                Exit Sub
            Else
                regFP.FP_Id = CLng(xFila.Item("FP_Id"))
                regFP.Nombre = CStr(xFila.Item("Nombre"))
                regFP.Plazos = CInt(xFila.Item("Plazos"))
                regFP.PDias = CInt(xFila.Item("PDias"))
                regFP.MDias = CInt(xFila.Item("MDias"))
                regFP.DM = CStr(xFila.Item("DM"))

                txtNombre.Text = regFP.Nombre
                txtPlazos.Text = CStr(regFP.Plazos)
                txtPDias.Text = CStr(regFP.PDias)
                txtMDias.Text = CStr(regFP.MDias)
                txtDM.Text = regFP.DM

                xFila = Nothing
                mAntReg = regFP.FP_Id

            End If

            ' The flags are reset only when a different record was loaded.
            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  GuardarDatos
    'Objetivo:  Guardar los datos mostrado en la pantalla
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub GuardarDatos()
        Dim xFila As DataRowView       'Fila del DataView
        Dim fila As Integer

        'Al Insertar un cambio en la Grid va a entrar y va a machacar el resgitro a pesar que lo estemos insertando 
        'asi que si esta insertando no machaque el registro y salga
        If mFichaChange = False Then Exit Sub
        'Vlidar
        If txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Forma de Pago")
            Exit Sub
        End If
        If txtDM.Text <> "D" And txtDM.Text <> "M" Then
            MsgBox("La Forma de Pago debe ser Diaria o Mensual (D / M)")
            Exit Sub
        End If
        If txtPlazos.Text.Trim = "" Then
            MsgBox("Debe introducir Numero de Plazos")
            Exit Sub
        End If
        If txtPDias.Text.Trim = "" Then
            MsgBox("Debe introducir unidades al Primer Plazo")
            Exit Sub
        End If
        If txtMDias.Text.Trim = "" Then
            MsgBox("Debe introducir unidades Entre Plazos")
            Exit Sub
        End If

        Try
            'Pasar los datos de la Ficha al Registro de Forma de Pago
            regFP.Nombre = txtNombre.Text
            ' Keystrokes limit these fields to digits. A number above the Integer range makes CInt
            ' throw, and the Catch reports it, so nothing is saved.
            regFP.Plazos = CInt(ValCDbl(txtPlazos.Text))
            regFP.PDias = CInt(ValCDbl(txtPDias.Text))
            regFP.MDias = CInt(ValCDbl(txtMDias.Text))
            regFP.DM = txtDM.Text

            If mFichaNew Then
                ' Creamos una nueva fila en el DataView y asignamos valores
                xFila = dsBase.Tables("FP").DefaultView.AddNew()

                xFila("Nombre") = regFP.Nombre
                xFila("Plazos") = regFP.Plazos
                xFila("PDias") = regFP.PDias
                xFila("MDias") = regFP.MDias
                xFila("DM") = regFP.DM

                ' A row from AddNew only joins the table on EndEdit. Without it the Update below
                ' would have nothing to insert.
                xFila.EndEdit()
                xFila = Nothing

                'Situarse en la Ultima Fila del Grid, si el filtro deja alguna
                If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList.Item(1, dgvList.RowCount - 1)
            Else
                'Actualizar el registro en Edicion 
                fila = dgvList.CurrentCell.RowIndex
                xFila = dsBase.Tables("FP").DefaultView.Item(dgvList.CurrentCell.RowIndex)
                ' BeginEdit and EndEdit commit the five fields as one change.
                xFila.BeginEdit()

                xFila("Nombre") = regFP.Nombre
                xFila("Plazos") = regFP.Plazos
                xFila("PDias") = regFP.PDias
                xFila("MDias") = regFP.MDias
                xFila("DM") = regFP.DM

                xFila.EndEdit()
                xFila = Nothing
            End If

            'Actualiza la fuente original de datos
            daFicha.Update(dsBase, "FP")
            ' Emptied before the refill: the saved row kept the key the table gave it, so Fill
            ' added the database's row beside it, and the grid kept blank rows.
            dsBase.Tables("FP").Clear()
            ' Refresca y visualiza los datos
            daFicha.Fill(dsBase, "FP")
            If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList.Item(1, If(mFichaNew, dgvList.RowCount - 1, fila))
            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        MostrarDatos()
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  BorrarDatos
    'Objetivo:  Borrar los datos mostrados en la pantalla
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub BorrarDatos()
        txtNombre.Text = ""
        txtDM.Text = "M"
        txtPlazos.Text = CStr(0)
        txtPDias.Text = CStr(0)
        txtMDias.Text = CStr(0)
        regFP.FP_Id = 0
        regFP.Nombre = ""
        regFP.DM = ""
        regFP.Plazos = 0
        regFP.PDias = 0
        regFP.MDias = 0
        mFichaChange = False
        ' FP_Id 0 marks a record with no row. mFichaNew makes the next save insert.
        mFichaNew = True
        SelectItem = False
        txtNombre.Focus()
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  EliminarDatos
    'Objetivo:  Eliminar la Forma de Pago seleccionada en el Grid
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub EliminarDatos()

        Try
            ' A new record that was never saved has no row to delete.
            If mFichaNew Then
                Exit Sub
            End If

            'Validacion - Ha Surgido error pq se ha borrado la ultima linea
            If dsBase.Tables("FP").DefaultView.Count = 0 Then
                Exit Sub
            End If

            If dgvList.RowCount = 0 Then
                Exit Sub
            End If

            'La Ficha General no se puede Borrar
            If dgvList("FP_Id", dgvList.CurrentRow.Index).Value = regFPdef.FP_Id Then
                MsgBox("Este Concepto es General y no se puede Eliminar.")
                Exit Sub
            End If

            'Pedir Confirmacion Para Eliminar
            If MsgBox("¿Desea Eliminar la Forma de Pago?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' Delete only marks the row. The Update below sends the DELETE to the database.
            dsBase.Tables("FP").DefaultView.Item(dgvList.CurrentCell.RowIndex).Delete()

            'Actualiza el origen de la Base de Datos
            daFicha.Update(dsBase, "FP")
            ' Refresca y visualiza los datos
            daFicha.Fill(dsBase, "FP")
            mFichaChange = False
            mFichaNew = False

            'Volver a Situarse en la Fila Borrada
            dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            MostrarDatos()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' After the error is shown, the data is reloaded and the form is redrawn from it.
            daFicha.Fill(dsBase, "FP")
            MostrarDatos()
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  txtNombre_GotFocus
    'Objetivo:  Cuando un control recibe el foco, seleciona el texto
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtNombre.GotFocus, txtMDias.GotFocus, txtPDias.GotFocus, txtDM.GotFocus, txtPlazos.GotFocus

        Dim xTextBox As TextBox = CType(sender, TextBox)
        xTextBox.SelectAll()
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtNombre.KeyDown, txtPlazos.KeyDown, txtPDias.KeyDown, txtMDias.KeyDown, txtDM.KeyDown

        ' Every key sets the flag, arrows and Tab included. A save prompt can therefore appear
        ' with no real edit.
        mFichaChange = True

    End Sub


    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  txtNombre_KeyPress
    'Objetivo:  Validar la pinchacion de Teclas
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtNombre.KeyPress, txtPlazos.KeyPress, txtPDias.KeyPress, txtMDias.KeyPress, txtDM.KeyPress

        Dim xTextBox As TextBox = CType(sender, TextBox)
        Dim xCadena As String

        mFichaChange = True

        'Borrar con retroceso
        If e.KeyChar = Convert.ToChar(System.Windows.Forms.Keys.Back) Then Exit Sub

        ' Focus selects all the text. A Space pressed with text selected then moves the caret to
        ' the end instead of replacing the value. In numeric fields this check runs before the 0
        ' toggle.
        If xTextBox.SelectedText.Length > 0 Then
            If e.KeyChar = Convert.ToChar(System.Windows.Forms.Keys.Space) Then
                xTextBox.SelectionLength = 0
                xTextBox.SelectionStart = xTextBox.TextLength
                e.Handled = True
                Exit Sub
            End If
        End If

        Select Case xTextBox.Name
            Case "txtDM"
                ' Every key is handled here, and only D or M reaches the box, upper-cased. Along
                ' with MaxLength 1, the box holds one letter or nothing.
                If CStr(e.KeyChar) = "D" Or CStr(e.KeyChar) = "d" Or _
                        CStr(e.KeyChar) = "M" Or CStr(e.KeyChar) = "m" Then
                    txtDM.Text = CStr(Char.ToUpper(e.KeyChar))
                End If
                e.Handled = True
            Case "txtPlazos", "txtPDias", "txtMDias"
                'En los campos Plazos, PDias y MDias
                If e.KeyChar = Convert.ToChar(System.Windows.Forms.Keys.Space) Then
                    ' Space toggles the field between "0" and empty. Any text starting with 0,
                    ' such as "05", is emptied.
                    If xTextBox.Text.StartsWith("0") Then
                        xTextBox.Text = ""
                    Else
                        xTextBox.Text = "0"
                    End If
                    e.Handled = True
                    Exit Sub
                End If

                'Admitir solo los caracteres validos: numéricos
                xCadena = "1234567890"
                If xCadena.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If

        End Select

    End Sub

    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtNombre.LostFocus, txtMDias.LostFocus, txtPDias.LostFocus, txtDM.LostFocus, txtPlazos.LostFocus
        Dim xTextBox As TextBox = CType(sender, TextBox)

        xTextBox.SelectionLength = 0
        'Rellenar los campos vacios con su valor por defecto

        Select Case xTextBox.Name
            Case "txtDM"
                ' An emptied field falls back to its default: M, or 0 for the numbers.
                If xTextBox.Text.Trim = "" Then xTextBox.Text = "M"
            Case "txtPlazos", "txtPDias", "txtMDias"
                If xTextBox.Text.Trim = "" Then xTextBox.Text = "0"
        End Select
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  txtFind_KeyPress
    'Objetivo:  Permitir Realizar los Filtros en las Columnas
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        Dim strCriterio As String    'Cadena a pasar a la condicion del filtro
        Dim strNomCol As String      'Nombre de la columna a filtrar

        ' Escape closes the search panel without changing the filter.
        If e.KeyChar = Convert.ToChar(System.Windows.Forms.Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        If e.KeyChar = Convert.ToChar(System.Windows.Forms.Keys.Enter) Then
            Try
                'Tipo de Dato de la Columna que vamos a filtrar
                strNomCol = dgvList.Columns(mColumFiltro).Name

                ' String columns filter with LIKE and wildcards on both sides, with quotes
                ' doubled. For example, ab'c gives Nombre like '*ab''c*'.
                If dsBase.Tables(0).Columns(strNomCol).DataType Is GetType(String) Then
                    'Para las Columnas de tipo string solo se puede buscar por el Like
                    If txtFind.Text = "" Then
                        ' Empty text clears the filter.
                        strCriterio = ""
                    Else
                        strCriterio = strNomCol & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        strCriterio = ""
                    Else
                        ' On other columns, text with no = < or > becomes an equality. For
                        ' example, 3 gives Plazos = 3, while >2 is used as typed: Plazos >2.
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            strCriterio = strNomCol & " = " & txtFind.Text
                        Else
                            strCriterio = strNomCol & " " & txtFind.Text
                        End If
                    End If
                End If

                ' Tables(0) is FP, the only table in dsBase.
                dsBase.Tables(0).DefaultView.RowFilter = strCriterio
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------
    'Rutina  :  txtFind_LostFocus
    'Objetivo:  Ocultar el control para Realizar los Filtros en las Columnas
    'Recibe  :  
    'Devuelve:  
    '-------------------------------------------------------------------------------------------------------------------
    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' Leaving the box hides the panel and leaves the filter as it was.
        If pnlFind.Visible = True Then
            pnlFind.Hide()
        End If
    End Sub

End Class
