' Client maintenance form with two tabs: tab 0 is a read-only grid over the whole Clientes table,
' and tab 1 is an edit card for one client. Load fills a DataSet through an OleDb adapter whose
' command builder supplies the insert, update and delete commands. MostrarDatos copies the current
' grid row into regCli and the card, and fetches the payment-method and VAT-regime names through
' short lookup queries. GuardarDatos and EliminarDatos write changes back with Update and then
' refill the table. The flags mFichaChange, mFichaNew and mAntReg tie the toolbar, tab, grid and
' closing handlers together. When Tag is "Salir", picking a row sets SelectItem and closes the
' form.
Imports System.Data.OleDb

Public Class frmFraFichaClientes

    ''' <summary>
    ''' Holds the Clientes table filled at load, plus FP and RIva tables that MostrarDatos fills for
    ''' one lookup each and then clears.
    ''' </summary>
    Dim dsBase As DataSet
    ''' <summary>
    ''' Adapter over SELECT * FROM Clientes; its builder-generated commands write every insert, edit
    ''' and delete, and it also refills the table afterwards.
    ''' </summary>
    Dim daFicha As OleDbDataAdapter
    ''' <summary>
    ''' Created anew for each lookup in MostrarDatos and disposed at the end of that method.
    ''' </summary>
    Dim daDatos As OleDbDataAdapter
    ''' <summary>
    ''' Cl_Id of the client last copied into the card. MostrarDatos skips reloading while the
    ''' current row has this id; -1 matches no row, so it forces a reload.
    ''' </summary>
    Dim mAntReg As Long
    ''' <summary>
    ''' Set by any keystroke in a card box, by the checkbox, or by a lookup pick. GuardarDatos
    ''' clears it only when the save succeeds, so callers test it after calling to tell whether the
    ''' save failed.
    ''' </summary>
    Dim mFichaChange As Boolean
    ''' <summary>
    ''' True after BorrarDatos blanks the card for a new client. It makes GuardarDatos add a row
    ''' instead of editing the current one, keeps the tab handler from reloading the card, and makes
    ''' EliminarDatos do nothing.
    ''' </summary>
    Dim mFichaNew As Boolean
    ''' <summary>
    ''' Grid column index the search panel filters on, set by a right-click on a header or by Space
    ''' in the grid.
    ''' </summary>
    Dim mColumFiltro As Integer
    ''' <summary>
    ''' Set to 0 at load; the tab handler reloads the card only while it is 0.
    ''' </summary>
    Dim mAntTab As Long


    Private Sub frmFraFichaClientes_FormClosing(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                               Handles Me.FormClosing
        ' Closing offers to save pending edits. If GuardarDatos rejects the data, the form stays
        ' open with them.
        If mFichaChange Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        ' Reached when nothing was pending, when the user answered No (edits are dropped), or
        ' after a successful save.
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Order matters here: the adapter and schema come first, then the data, then the grid binding,
    ''' so columns exist before they are hidden or resized. The shared text-box handlers and the
    ''' state flags are set before the form is shown.
    ''' </summary>
    Private Sub frmFraFichaClientes_Load(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) Handles MyBase.Load
        ' Codigo de acceso a datos con SQL
        Dim strSQL As String


        ' Ocultamos buscador
        pnlFind.Visible = False

        ' Creamos DataAdapter's y Data Set
        strSQL = "SELECT * FROM Clientes"
        daFicha = New OleDbDataAdapter(strSQL, ConexionConBD)
        ' The builder derives the UPDATE, INSERT and DELETE statements from the SELECT and the key
        ' it reads from the source; fetching them here attaches them to the adapter for later
        ' Update calls.
        Dim cb As New OleDbCommandBuilder(daFicha)
        daFicha.UpdateCommand = cb.GetUpdateCommand()
        daFicha.InsertCommand = cb.GetInsertCommand()
        daFicha.DeleteCommand = cb.GetDeleteCommand()
        dsBase = New DataSet()

        ' Definimos Schemas de la DB
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Loading the schema with its primary key first lets later Fill calls match database rows
        ' to existing DataSet rows by key, refreshing them instead of appending copies.
        daFicha.FillSchema(dsBase, SchemaType.Source, "Clientes")

        ' Rellenamos con contenido los Datasets
        daFicha.Fill(dsBase, "Clientes")

        ' Cargamos datos en datagrid
        Me.dgvList.DataSource = dsBase.Tables("Clientes").DefaultView

        ' Hacemos ocultar cabecera
        dgvList.RowHeadersVisible = False

        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        dgvList.MultiSelect = False

        dgvList.ReadOnly = True

        dgvList.AllowUserToAddRows = False

        dgvList.AllowUserToDeleteRows = False

        dgvList.AllowUserToResizeColumns = False

        dgvList.AllowUserToResizeRows = False

        ' Grid de Clientes Ocultamos columnas
        Dim cll As DataGridViewColumn
        ' Every column is hidden first, then only Codigo, Nombre, Poblacion and NIF are shown
        ' again.
        For Each cll In Me.dgvList.Columns
            cll.Visible = False
        Next


        Me.dgvList.Columns("Codigo").Visible = True

        Me.dgvList.Columns("Nombre").Visible = True

        Me.dgvList.Columns("Nombre").Width = 250

        Me.dgvList.Columns("Poblacion").Visible = True

        Me.dgvList.Columns("NIF").Visible = True

        ' Setting the current cell raises RowEnter, which writes the first client's code and name
        ' into txtFicha.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Codigo", 0)
        End If

        ' The search panel sits over the grid, and its text box and label are sized from the
        ' panel's width.
        pnlFind.Top = dgvList.Top + 50
        pnlFind.Left = dgvList.Left + 20
        pnlFind.Width = dgvList.Width - 60
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25
        txtFind.Left = 10
        lblFind.Left = 15

        ' Controladores de eventos de los cuadros de texto de la ficha

        AddHandler Me.txtCodigo.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtNIF.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtDireccion.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtPoblacion.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtCodPostal.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtProvincia.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtTelefono.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtFax.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtWWW.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtEmail.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtBanco.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtBIC.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtIBAN.GotFocus, AddressOf txtNombre_GotFocus

        AddHandler Me.txtObservCliInt.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtObservCliAlb.GotFocus, AddressOf txtNombre_GotFocus
        AddHandler Me.txtObservCliFra.GotFocus, AddressOf txtNombre_GotFocus

        AddHandler Me.txtCodigo.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtNIF.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtDireccion.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtPoblacion.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtCodPostal.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtProvincia.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtTelefono.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtFax.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtWWW.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtEmail.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtBanco.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtBIC.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtIBAN.KeyDown, AddressOf txtNombre_KeyDown

        AddHandler Me.txtObservCliInt.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtObservCliAlb.KeyDown, AddressOf txtNombre_KeyDown
        AddHandler Me.txtObservCliFra.KeyDown, AddressOf txtNombre_KeyDown

        AddHandler Me.txtCodigo.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtNIF.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtDireccion.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtPoblacion.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtCodPostal.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtProvincia.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtTelefono.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtFax.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtWWW.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtEmail.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtBanco.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtBIC.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtIBAN.KeyPress, AddressOf txtNombre_KeyPress

        AddHandler Me.txtObservCliInt.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtObservCliAlb.KeyPress, AddressOf txtNombre_KeyPress
        AddHandler Me.txtObservCliFra.KeyPress, AddressOf txtNombre_KeyPress


        ' The limit of 9 on txtCodigo matches GuardarDatos, which accepts only a code exactly 9
        ' characters long after trimming.
        Me.txtCodigo.MaxLength = 9
        Me.txtNombre.MaxLength = 50
        Me.txtDireccion.MaxLength = 50
        Me.txtCodPostal.MaxLength = 5
        Me.txtPoblacion.MaxLength = 30
        Me.txtProvincia.MaxLength = 30
        Me.txtNIF.MaxLength = 10
        Me.txtTelefono.MaxLength = 12
        Me.txtFax.MaxLength = 12
        Me.txtWWW.MaxLength = 50
        Me.txtEmail.MaxLength = 50
        Me.txtBanco.MaxLength = 15
        Me.txtBIC.MaxLength = 11
        Me.txtIBAN.MaxLength = 34
        Me.txtObservCliInt.MaxLength = 255
        Me.txtObservCliAlb.MaxLength = 255
        Me.txtObservCliFra.MaxLength = 255

        ' Acciones especiales
        dgvList.AutoGenerateColumns = False

        'Valor de reg anterior para que 1º en cargar grabe valor
        mAntReg = -1
        ' These flags are cleared after the grid and card are set up, so nothing done during
        ' loading counts as an edit.
        mFichaChange = False
        mFichaNew = False
        ' SelectItem is read by the lookup buttons after their dialog closes, and set true here
        ' when a client is chosen.
        SelectItem = False

        ' Campo de Ficha solo lectura
        Me.txtFicha.ReadOnly = True

        ' Asignacion de toolTips
        ToolTipListRegIva.SetToolTip(btnListRegIva, "Listado Regimenes de Iva")
        ToolTipListFP.SetToolTip(btnListFP, "Listado Formas de Pago")

        ' Seleccionamos tab de listado y lo mostramos
        TabControl1.SelectedIndex = 0
        mAntTab = 0

        ' The form is shown before the grid receives focus, because a control on a hidden form
        ' cannot take focus.
        Me.Show()

        Me.dgvList.Focus()

    End Sub

    ''' <summary>
    ''' Actions are chosen by each toolbar item's Text, so renaming an item's caption changes which
    ''' branch it reaches.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, _
                 ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                 Handles ToolStrip1.ItemClicked

        Dim CellRow As Integer

        ' Si estamos en ficha y hay cambios nos preguntamos si
        ' quiere actualizar antes de mover a otro registro, o eliminar
        If mFichaChange And (e.ClickedItem.Text <> "Eliminar") _
                        And (e.ClickedItem.Text <> "Guardar") Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                GuardarDatos()
                ' Si no se han podido guardar seguimos en la ficha con los cambios
                If mFichaChange Then Exit Sub
            End If
            ' Answering No drops the edits. The next MostrarDatos reloads the card only if the
            ' target row's Cl_Id differs from mAntReg.
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text

            Case "Inicio"
                ' Movemos a 1º registro
                If Not IsNothing(dgvList.CurrentCell) Then
                    CellRow = dgvList.CurrentCell.RowIndex
                    If CellRow > 0 Then
                        ' Every move sets CurrentCell on column 1 of the target row. MostrarDatos
                        ' then reads the DefaultView row at the same index, which matches because
                        ' the grid is bound to that view.
                        dgvList.CurrentCell = dgvList(1, 0)
                        MostrarDatos()
                    End If
                End If

            Case "Anterior"
                ' Movemos a registro Anterior
                If Not IsNothing(dgvList.CurrentCell) Then
                    CellRow = dgvList.CurrentCell.RowIndex
                    If CellRow > 0 Then
                        ' From row 3 this goes to row 2; at row 0 nothing happens.
                        CellRow -= 1
                        dgvList.CurrentCell = dgvList(1, CellRow)
                        MostrarDatos()
                    End If
                End If

            Case "Siguiente"
                ' Movemos a registro contiguo
                If Not IsNothing(dgvList.CurrentCell) Then
                    CellRow = dgvList.CurrentCell.RowIndex
                    ' The last index is RowCount - 1, so with 10 rows Siguiente stops at index 9.
                    If CellRow < dgvList.RowCount - 1 Then
                        CellRow += 1
                        dgvList.CurrentCell = dgvList(1, CellRow)
                        MostrarDatos()
                    End If
                End If

            Case "Ultimo"
                ' Movemos a ultimo registro
                If Not IsNothing(dgvList.CurrentCell) Then
                    CellRow = dgvList.CurrentCell.RowIndex
                    If CellRow < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If

            Case "Nuevo"
                ' Switching to the card first may run the tab handler, which loads the current
                ' row; BorrarDatos then blanks the card and sets mFichaNew, so a later Guardar
                ' inserts a new row.
                TabControl1.SelectedIndex = 1
                BorrarDatos()

            Case "Guardar"
                GuardarDatos()

            Case "Eliminar"
                EliminarDatos()

            Case "Aceptar"
                ' Picking through the toolbar works like a double-click. Closing leaves regCli
                ' holding the client that MostrarDatos loaded, and FormClosing still asks about
                ' unsaved edits.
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
    ''' Entering the card from the list loads the current row unless a new client is being typed.
    ''' Returning to the list offers to save, then clears both flags whether or not the save
    ''' succeeded.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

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

    ''' <summary>
    ''' Double-clicking switches to the card, which loads the row. When Tag is "Salir", the form
    ''' then closes with SelectItem true.
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                       Handles dgvList.CellDoubleClick
        TabControl1.SelectedIndex = 1
        SelectItem = True
        If Me.Tag = "Salir" Then
            Me.Close()
        End If

    End Sub


    Private Sub dgvList_ColumnHeaderMouseClick(ByVal sender As Object, _
                                               ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) _
                                               Handles dgvList.ColumnHeaderMouseClick

        ' Only a right-click opens the search. Its label shows the column's Name, whereas Space in
        ' the grid shows the HeaderText.
        If e.Button = MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            lblFind.Text = "Buscar en Columna : " + dgvList.Columns(mColumFiltro).Name
            Me.txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If

    End Sub

    Private Sub dgvList_KeyDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' The grid moves its current row down after this key; it is put back on the row the card
            ' shows, so Guardar and Eliminar act on that row.
            Dim fila As Integer = dgvList.CurrentCellAddress.Y
            ' BeginInvoke queues the restore until the grid has finished its own Enter handling;
            ' running it inline would be undone by the grid's move. A row index of -1 means there
            ' is no current cell. When Tag is "Salir" the form closes, so no restore is queued.
            If fila >= 0 And Me.Tag <> "Salir" Then BeginInvoke(New MethodInvoker(Sub() dgvList.CurrentCell = dgvList(1, fila)))
            TabControl1.SelectedIndex = 1
            SelectItem = True
            If Me.Tag = "Salir" Then
                Me.Close()
            End If
        End If

        ' Escape always closes the form without a selection, in either picker or normal use.
        If e.KeyCode = Keys.Escape Then
            SelectItem = False
            Me.Close()
        End If

        If e.KeyCode = Keys.Space Then
            If Not IsNothing(dgvList.CurrentCell) Then
                ' With no current cell, the search falls back to the Codigo column.
                mColumFiltro = dgvList.CurrentCell.ColumnIndex
            Else
                mColumFiltro = dgvList.Columns("Codigo").Index
            End If
            lblFind.Text = "Buscar en Columna : " + dgvList.Columns(mColumFiltro).HeaderText
            Me.txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvList_RowEnter(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                       Handles dgvList.RowEnter

        ' RowEnter fires before the entered row becomes current, so the code reads the row from
        ' e.RowIndex rather than from CurrentCell.
        Me.txtFicha.Text = ValString(dgvList("Codigo", e.RowIndex).Value, 0, "") + " - " + _
                           ValString(dgvList("Nombre", e.RowIndex).Value, 0, "")

    End Sub

    ''' <summary>
    ''' Fills the card from the grid's current row, and does nothing while the list tab is shown.
    ''' The lookup tables are filled for one query each and cleared in the second Try, so Rows(0) is
    ''' always the row just fetched.
    ''' </summary>
    Private Sub MostrarDatos()

        Dim strSQL As String
        Dim DrCliente As System.Data.DataRowView
        Dim DrFP As DataRow
        Dim DrRIva As DataRow

        ' Si no estamos en ficha salimos
        If TabControl1.SelectedIndex = 0 Then
            Return
        End If

        Try

            ' Si esta vacio limpiamos cuadros
            If dsBase.Tables("Clientes").DefaultView.Count = 0 Then
                BorrarDatos()
            Else
                ' Cargamos el registro solo si es uno diferente del actual
                ' Leemos datos del Recordset y los metemos en los TextBox,
                DrCliente = dsBase.Tables("Clientes").DefaultView(dgvList.CurrentCell.RowIndex)

                ' Solo lo cargamos si es diferente
                If mAntReg = DrCliente("Cl_Id") Then
                    Exit Sub
                Else

                    regCli.Cl_Id = DrCliente("Cl_Id")
                    regCli.Codigo = DrCliente("Codigo")
                    regCli.Nombre = DrCliente("Nombre")
                    regCli.Direccion = ValString(DrCliente("Direccion"), 0, "")
                    regCli.CodPostal = DrCliente("CodPostal")
                    regCli.Poblacion = DrCliente("Poblacion")
                    regCli.Provincia = DrCliente("Provincia")
                    regCli.NIF = DrCliente("NIF")
                    regCli.Telefono1 = DrCliente("Telefono1")
                    regCli.Telefono2 = DrCliente("Telefono2")
                    regCli.WWW = ValString(DrCliente("WWW"), 0, "")
                    regCli.Email = ValString(DrCliente("Email"), 0, "")
                    regCli.FP_Id = DrCliente("FP_Id")
                    regCli.RIva_Id = DrCliente("RIva_Id")
                    regCli.Banco = DrCliente("Banco")
                    regCli.BIC = ValString(DrCliente("BIC"), 0, "")
                    regCli.IBAN = ValString(DrCliente("IBAN"), 0, "")
                    regCli.ObservInt = DrCliente("ObservInt")
                    regCli.ObservAlb = DrCliente("ObservAlb")
                    regCli.ObservFra = DrCliente("ObservFra")
                    regCli.ImpAlbValor = ValField(DrCliente("ImpAlbValor"), "Boolean", 0, TriState.False)

                    Me.txtCodigo.Text = regCli.Codigo
                    Me.txtNombre.Text = regCli.Nombre
                    Me.txtDireccion.Text = regCli.Direccion
                    Me.txtCodPostal.Text = regCli.CodPostal
                    Me.txtPoblacion.Text = regCli.Poblacion
                    Me.txtProvincia.Text = regCli.Provincia
                    Me.txtNIF.Text = regCli.NIF
                    Me.txtTelefono.Text = regCli.Telefono1
                    Me.txtFax.Text = regCli.Telefono2
                    Me.txtWWW.Text = regCli.WWW
                    Me.txtEmail.Text = regCli.Email
                    ' Setting Checked can raise CheckedChanged, which sets mFichaChange; the flag
                    ' is cleared again after the Try, once all fields are loaded.
                    Me.chkImpAlbValorado.Checked = regCli.ImpAlbValor
                    Me.txtBanco.Text = regCli.Banco
                    Me.txtBIC.Text = regCli.BIC
                    Me.txtIBAN.Text = regCli.IBAN
                    Me.txtObservCliInt.Text = regCli.ObservInt
                    Me.txtObservCliAlb.Text = regCli.ObservAlb
                    Me.txtObservCliFra.Text = regCli.ObservFra

                    DrCliente = Nothing

                    ' Leemos forma de pago asociada
                    strSQL = "SELECT * FROM FP WHERE FP_Id = " + regCli.FP_Id.ToString
                    daDatos = New OleDbDataAdapter(strSQL, ConexionConBD)
                    daDatos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daDatos.FillSchema(dsBase, SchemaType.Source, "FP")

                    ' Rellenamos el DataSet con el contenido de la consulta
                    daDatos.Fill(dsBase, "FP")

                    ' Si hay datos, puede que no los haya
                    If dsBase.Tables("FP").Rows.Count > 0 Then

                        DrFP = dsBase.Tables("FP").Rows(0)

                        regFP.FP_Id = DrFP("FP_Id")
                        regFP.Nombre = DrFP("Nombre")
                        regFP.Plazos = DrFP("Plazos")
                        regFP.PDias = DrFP("PDias")
                        regFP.MDias = DrFP("MDias")
                        regFP.DM = DrFP("DM")

                        DrFP = Nothing

                        Me.txtFP.Text = regFP.Nombre

                    End If

                    ' Leemos regimen de iva asociado
                    strSQL = "SELECT * FROM RIva WHERE RIva_Id = " + regCli.RIva_Id.ToString
                    daDatos = New OleDbDataAdapter(strSQL, ConexionConBD)
                    daDatos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daDatos.FillSchema(dsBase, SchemaType.Source, "RIva")

                    ' Rellenamos el DataSet con el contenido de la consulta
                    daDatos.Fill(dsBase, "RIva")

                    ' Si hay datos, puede que no los haya
                    If dsBase.Tables("RIva").Rows.Count > 0 Then

                        DrRIva = dsBase.Tables("RIva").Rows(0)

                        regRIva.RIva_Id = DrRIva("RIva_Id")
                        regRIva.Nombre = DrRIva("Nombre")

                        DrRIva = Nothing

                        Me.txtRegIva.Text = regRIva.Nombre

                    End If

                    ' mAntReg is recorded only after both lookups succeed, so an exception earlier
                    ' leaves it unchanged and the next call tries again.
                    mAntReg = regCli.Cl_Id

                End If

            End If

            ' Grabamos datos para dejar indicador de no cambios en ficha
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            ' Control error
            MsgBox(ex.Message)
        End Try

        ' The cleanup runs even after an error. Its own errors are ignored, for example when the
        ' lookup tables were never created or daDatos is still Nothing.
        Try
            ' Borramos los datos del Data Set
            dsBase.Tables("FP").Clear()
            dsBase.Tables("RIva").Clear()

            ' Cerramos datAdapter
            daDatos.Dispose()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Validates the card, writes it into a new or existing DataView row, sends the changes with
    ''' Update, then refills the table and reselects the row. Every early exit and every failure
    ''' leaves mFichaChange true, which the callers use to keep the edits on screen.
    ''' </summary>
    Private Sub GuardarDatos()

        Dim strCodigo As String
        Dim dv As DataView
        Dim nRow As DataRowView
        Dim VarReg As DataRowView
        Dim fila As Integer

        ' Si no hay cambios salimos
        If Not mFichaChange Then
            Return
        End If

        ' The check is on trimmed length only: "12345" is rejected, while any 9 characters pass.
        If Me.txtCodigo.Text.Trim.Length <> 9 Then
            MsgBox("Codigo incorrecto : Debe tener 9 digitos")
            Exit Sub
        End If

        If Me.txtNIF.Text.Trim = "" Then
            MsgBox("Debe introducir el NIF")
            Exit Sub
        End If

        If Me.txtNombre.Text.Trim = "" Then
            MsgBox("Debe introducir un Nombre de Cliente")
            Exit Sub
        End If

        ' regCli.FP_Id and regCli.RIva_Id come from BorrarDatos defaults, from MostrarDatos, or
        ' from the lookup buttons; 0 means none was chosen.
        If regCli.FP_Id = 0 Then
            MsgBox("Debe seleccionar una forma de Pago")
            Exit Sub
        End If

        If regCli.RIva_Id = 0 Then
            MsgBox("Debe seleccionar un Regimen de Iva")
            Exit Sub
        End If

        Try

            strCodigo = Me.txtCodigo.Text

            ' Comprobamos que no exista otro registro con el mismo Codigo
            If regCli.Codigo <> strCodigo Then

                ' A fresh DataView over the table ignores the grid's search filter, so a duplicate
                ' hidden from the grid is still found.
                dv = New DataView(dsBase.Tables("Clientes"))
                dv.RowFilter = "Codigo like '" & strCodigo & "'"

                If dv.Count > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbCrLf & _
                           vbCrLf & _
                           "Ya existe un Cliente con ese Codigo.")
                    dv.Dispose()
                    Exit Sub
                End If

                dv.Dispose()

            End If


            ' Actualizamos la estructura con los datos
            regCli.Codigo = Me.txtCodigo.Text
            regCli.Nombre = Me.txtNombre.Text
            regCli.Direccion = Me.txtDireccion.Text
            regCli.CodPostal = Me.txtCodPostal.Text
            regCli.Poblacion = Me.txtPoblacion.Text
            regCli.Provincia = Me.txtProvincia.Text
            regCli.NIF = Me.txtNIF.Text
            regCli.Telefono1 = Me.txtTelefono.Text
            regCli.Telefono2 = Me.txtFax.Text
            regCli.WWW = Me.txtWWW.Text
            regCli.Email = Me.txtEmail.Text
            regCli.Banco = Me.txtBanco.Text
            regCli.BIC = Me.txtBIC.Text
            regCli.IBAN = Me.txtIBAN.Text
            regCli.ObservInt = Me.txtObservCliInt.Text
            regCli.ObservAlb = Me.txtObservCliAlb.Text
            regCli.ObservFra = Me.txtObservCliFra.Text
            regCli.ImpAlbValor = Me.chkImpAlbValorado.Checked

            ' Si estamos modificando o en nuevo registro
            If mFichaNew = True Then
                ' AddNew adds the row to the view, and EndEdit commits it to the table with the
                ' key value the table assigns.
                nRow = dsBase.Tables("Clientes").DefaultView.AddNew()
                nRow("Codigo") = regCli.Codigo
                nRow("Nombre") = regCli.Nombre
                nRow("Direccion") = regCli.Direccion
                nRow("CodPostal") = regCli.CodPostal
                nRow("Poblacion") = regCli.Poblacion
                nRow("Provincia") = regCli.Provincia
                nRow("NIF") = regCli.NIF
                nRow("Telefono1") = regCli.Telefono1
                nRow("Telefono2") = regCli.Telefono2
                nRow("WWW") = regCli.WWW
                nRow("Email") = regCli.Email
                nRow("Banco") = regCli.Banco
                nRow("BIC") = regCli.BIC
                nRow("IBAN") = regCli.IBAN
                nRow("ObservInt") = regCli.ObservInt
                nRow("ObservAlb") = regCli.ObservAlb
                nRow("ObservFra") = regCli.ObservFra
                nRow("FP_Id") = regCli.FP_Id
                nRow("RIva_Id") = regCli.RIva_Id
                nRow("ImpAlbValor") = regCli.ImpAlbValor
                nRow.EndEdit()
                nRow = Nothing

                ' Ponemos indicador en ultima fila, si el filtro deja alguna.
                If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)

            Else
                ' The row index is kept so the same position can be selected again after the
                ' refill.
                fila = dgvList.CurrentCell.RowIndex
                VarReg = dsBase.Tables("Clientes").DefaultView(dgvList.CurrentCell.RowIndex)
                VarReg.BeginEdit()
                VarReg("Codigo") = regCli.Codigo
                VarReg("Nombre") = regCli.Nombre
                VarReg("Direccion") = regCli.Direccion
                VarReg("CodPostal") = regCli.CodPostal
                VarReg("Poblacion") = regCli.Poblacion
                VarReg("Provincia") = regCli.Provincia
                VarReg("NIF") = regCli.NIF
                VarReg("Telefono1") = regCli.Telefono1
                VarReg("Telefono2") = regCli.Telefono2
                VarReg("WWW") = regCli.WWW
                VarReg("Email") = regCli.Email
                VarReg("Banco") = regCli.Banco
                VarReg("BIC") = regCli.BIC
                VarReg("IBAN") = regCli.IBAN
                VarReg("ObservInt") = regCli.ObservInt
                VarReg("ObservAlb") = regCli.ObservAlb
                VarReg("ObservFra") = regCli.ObservFra
                VarReg("FP_Id") = regCli.FP_Id
                VarReg("RIva_Id") = regCli.RIva_Id
                VarReg("ImpAlbValor") = regCli.ImpAlbValor
                VarReg.EndEdit()
                VarReg = Nothing
            End If

            ' Salvamos los datos en la DB y releemos la informacion
            daFicha.Update(dsBase, "Clientes")
            ' Emptied before the refill: the saved row kept the key the table gave it, so Fill
            ' added the database's row beside it, and the grid kept blank rows.
            dsBase.Tables("Clientes").Clear()
            daFicha.Fill(dsBase, "Clientes")
            ' A new client is selected on the last row and an edited one on its old index; for
            ' example, editing row 7 returns to row 7.
            If dgvList.RowCount > 0 Then dgvList.CurrentCell = dgvList(1, If(mFichaNew, dgvList.RowCount - 1, fila))

            ' Grabamos datos para dejar indicador de no cambios en ficha
            mFichaChange = False
            mFichaNew = False

        Catch ex As Exception
            ' Control error
            MsgBox(ex.Message)
        End Try

        ' After an edit, mAntReg already equals the row's Cl_Id, so MostrarDatos keeps the card as
        ' typed; a newly inserted row has a different id and is read in.
        MostrarDatos()

    End Sub

    ''' <summary>
    ''' Blanks the card and regCli for a new client, and sets the default payment method and VAT
    ''' regime from regFPdef and regRIvadef with the valued-delivery-note box checked.
    ''' </summary>
    Private Sub BorrarDatos()

        ' Inicializamos los elementos del formulario
        Me.txtCodigo.Text = ""
        Me.txtNombre.Text = ""
        Me.txtDireccion.Text = ""
        Me.txtCodPostal.Text = ""
        Me.txtPoblacion.Text = ""
        Me.txtProvincia.Text = ""
        Me.txtNIF.Text = ""
        Me.txtTelefono.Text = ""
        Me.txtFax.Text = ""
        Me.txtWWW.Text = ""
        Me.txtEmail.Text = ""
        ' Setting Checked can raise CheckedChanged and mark the card as changed, which is why
        ' mFichaChange is cleared only after all fields are set.
        Me.chkImpAlbValorado.Checked = True
        Me.txtFP.Text = regFPdef.Nombre
        Me.txtRegIva.Text = regRIvadef.Nombre
        Me.txtBanco.Text = ""
        Me.txtBIC.Text = ""
        Me.txtIBAN.Text = ""
        Me.txtObservCliInt.Text = ""
        Me.txtObservCliAlb.Text = ""
        Me.txtObservCliFra.Text = ""

        regCli.Cl_Id = 0
        regCli.Codigo = ""
        regCli.Nombre = ""
        regCli.Direccion = ""
        regCli.CodPostal = ""
        regCli.Poblacion = ""
        regCli.Provincia = ""
        regCli.NIF = ""
        regCli.Telefono1 = ""
        regCli.Telefono2 = ""
        regCli.WWW = ""
        regCli.Email = ""
        regCli.ImpAlbValor = True
        regCli.Banco = ""
        regCli.BIC = ""
        regCli.IBAN = ""
        regCli.ObservInt = ""
        regCli.ObservAlb = ""
        regCli.ObservFra = ""
        regCli.FP_Id = regFPdef.FP_Id
        regCli.RIva_Id = regRIvadef.RIva_Id

        ' Grabamos datos para dejar indicador de no cambios en ficha
        mFichaChange = False

        ' Nuevo registro anulamos grabar anterior
        mFichaNew = True

        ' Limpiamos Indicador selecc de registros
        SelectItem = False

    End Sub

    ''' <summary>
    ''' Refuses while a new, unsaved client is on the card or when the list is empty. After
    ''' confirmation it deletes the view row at the current index, sends the DELETE, refills, and
    ''' shows whichever row is then current.
    ''' </summary>
    Private Sub EliminarDatos()

        ' Eliminamos el registro tomado como indicador
        Try

            If mFichaNew Then
                Exit Sub
            End If

            If dsBase.Tables("Clientes").DefaultView.Count = 0 Then
                Exit Sub
            End If

            If dgvList.RowCount = 0 Then
                Exit Sub
            End If

            ' Damos aviso y salimos si eligen no ejecutar eliminacion
            If MsgBox("¿Desea Eliminar el Cliente?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' The deleted row leaves the DefaultView at once, so the grid drops it before the
            ' database call.
            dsBase.Tables("Clientes").DefaultView(dgvList.CurrentCell.RowIndex).Delete()
            daFicha.Update(dsBase, "Clientes")
            daFicha.Fill(dsBase, "Clientes")

            mFichaChange = False
            mFichaNew = False

            If dgvList.RowCount > 0 Then
                dgvList.Rows(dgvList.CurrentCell.RowIndex).Selected = True
            End If

            MostrarDatos()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' On failure the table is refilled and the card reloaded, so the screen shows what the
            ' database holds.
            daFicha.Fill(dsBase, "Clientes")
            MostrarDatos()
        End Try
    End Sub


    ''' <summary>
    ''' Selecting all on focus lets typing replace the whole value. Every card box shares this
    ''' handler through the AddHandler calls in Load.
    ''' </summary>
    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles txtNombre.GotFocus
        Dim TextBox1 As TextBox
        TextBox1 = CType(sender, TextBox)
        TextBox1.SelectAll()
    End Sub


    Private Sub txtNombre_KeyDown(ByVal sender As Object, _
                   ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown

        ' Any key counts, including arrows and Tab, so just moving through a box marks the card as
        ' changed.
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Backspace passes through unchanged. With text selected, for example all of "ACME" right
    ''' after focus, Space moves the caret to the end and is swallowed instead of replacing the
    ''' selection. Enter in txtCodigo passes the code through ValCodigo with length 9.
    ''' </summary>
    Private Sub txtNombre_KeyPress(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress

        Dim TextBox1 As TextBox

        TextBox1 = CType(sender, TextBox)
        mFichaChange = True

        ' Validamos pulsación de teclas
        ' Retroceso
        If e.KeyChar = Convert.ToChar(Keys.Back) Then

        Else
            If TextBox1.SelectedText.Length > 0 Then

                If e.KeyChar = Convert.ToChar(Keys.Space) Then
                    TextBox1.SelectionLength = 0
                    TextBox1.SelectionStart = TextBox1.TextLength
                    e.Handled = True
                    Exit Sub
                End If
            End If

            Select Case TextBox1.Name

                Case "txtCodigo"
                    If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                        TextBox1.Text = ValCodigo(TextBox1.Text, 9)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Builds a RowFilter for the grid's view from the chosen column. For a text column, Nombre and
    ''' O'Neil give Nombre like '*O''Neil*', with the quote doubled. For other columns, a bare value
    ''' gives Cl_Id = 12, while typed operators pass through, so &gt;5 gives Cl_Id &gt;5.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As System.Object, _
                                 ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                 Handles txtFind.KeyPress


        Dim strFiltro As String

        ' Si es Escape cerramos ventana de Buscar
        If e.KeyChar = Convert.ToChar(Keys.Escape) Then
            e.Handled = True
            pnlFind.Hide()
            dgvList.Focus()
        End If

        ' Si es Intro realizamos búsqueda
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Try
                strFiltro = dgvList.Columns(mColumFiltro).Name

                ' Tables(0) is Clientes because Load adds that table to the DataSet first, so this
                ' reads the column type and the view the grid is bound to.
                If dsBase.Tables(0).Columns(strFiltro).DataType Is GetType(String) Then
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        strFiltro += " like '*" + txtFind.Text.Replace("'", "''") + "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        strFiltro = ""
                    Else
                        If txtFind.Text.IndexOf("=") = -1 And _
                           txtFind.Text.IndexOf("<") = -1 And _
                           txtFind.Text.IndexOf(">") = -1 Then
                            strFiltro += " = " + txtFind.Text
                        Else
                            strFiltro += " " + txtFind.Text
                        End If
                    End If
                End If

                ' Empty search text clears the filter. An expression the DataView rejects throws,
                ' its message is shown, and the old filter stays.
                dsBase.Tables(0).DefaultView.RowFilter = strFiltro
                e.Handled = True
                pnlFind.Hide()
                dgvList.Focus()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Leaving the search box hides the panel without applying the filter.
    ''' </summary>
    Private Sub txtFind_LostFocus(ByVal sender As Object, _
                  ByVal e As System.EventArgs) Handles txtFind.LostFocus

        If pnlFind.Visible Then
            pnlFind.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Opens the list dialog modally in "RIva" mode, then reads SelectItem and regRIva. A pick is
    ''' copied into regCli and marks the card as changed, and SelectItem is reset so the next check
    ''' starts false.
    ''' </summary>
    Private Sub btnListRegIva_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles btnListRegIva.Click

        ' Mostramos Ventana de Listado de Regimenes de Iva
        frmFraListados.Listado = "RIva"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            regCli.RIva_Id = regRIva.RIva_Id
            txtRegIva.Text = regRIva.Nombre
            mFichaChange = True
        End If

    End Sub

    ''' <summary>
    ''' Works like the VAT-regime button, but with the "FP" list and regFP.
    ''' </summary>
    Private Sub btnListFP_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnListFP.Click
        ' Mostramos Ventana de Listado de Formas de Pago
        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            regCli.FP_Id = regFP.FP_Id
            txtFP.Text = regFP.Nombre
            mFichaChange = True
        End If

    End Sub

    Private Sub chkImpAlbValorado_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) _
                                                 Handles chkImpAlbValorado.CheckedChanged
        ' This also fires when code sets Checked, which is why BorrarDatos and MostrarDatos clear
        ' mFichaChange afterwards.
        mFichaChange = True
    End Sub
End Class
