' Shows delivery notes (Albaranes) joined to their client name in a grid where only the Sel and
' Impr check columns can be edited, and saves those two flags back by Alb_Id. The filter controls
' feed btnMostrar_Click, which builds one FROM/WHERE text and uses it three ways: for the amount
' total, for the grid query kept in strQry, and for the print query kept in strQryImpr. Each grid
' edit sets mFichaChange. Reloading, printing, deleting and closing all finish the current edit
' and run the adapter update first, so no flag is lost. Until btnMostrar_Click runs, strQry holds
' the Load query and strQryImpr is unset.
Imports System.Data.OleDb

Partial Public Class frmFraEmiAlb

    ''' <summary>
    ''' Holds the single "Albaranes" table that daAlbaranes fills and the grid is bound to.
    ''' </summary>
    Private dsBase As DataSet
    ''' <summary>
    ''' Its SelectCommand text is replaced on every btnMostrar_Click; its UpdateCommand is
    ''' cmdUpdate, so Update only ever writes Sel and Impr.
    ''' </summary>
    Private daAlbaranes As OleDbDataAdapter
    Private cmdUpdate As OleDbCommand
    Private cmdInsert As OleDbCommand
    Private cmdDelete As OleDbCommand

    Dim mAntReg As Long
    ''' <summary>
    ''' Set by dgvFacturas_CellValueChanged and cleared after each successful daAlbaranes.Update; it
    ''' decides whether the save-before-action blocks call Update at all.
    ''' </summary>
    Dim mFichaChange As Boolean
    Dim mFichaNew As Boolean

    Dim mregRec As datRec
    ''' <summary>
    ''' Filled from the shared regCli when the client picker returns a choice; its Cl_Id goes into
    ''' the client filter.
    ''' </summary>
    Dim mregCli As datCli
    Dim mregER As datER
    Dim mregERIns As datER
    Dim mregFra As datFra
    Dim mregInsCli As datCli
    Dim mregProd As datProd
    Dim mregFam As datFam
    Dim mregAlb As datAlb

    ''' <summary>
    ''' These hold ValCDate's "i" output and go between # marks in the date filter. Only the Enter
    ''' and LostFocus handlers of the date boxes set them.
    ''' </summary>
    Dim FechaInicio As String
    Dim FechaFinal As String
    ''' <summary>
    ''' After btnMostrar_Click, strQry is the grid query for the current filter (used by the list
    ''' printout) and strQryImpr is the same query limited to Sel = True rows.
    ''' </summary>
    Dim strQry As String
    Dim strQryImpr As String

    ''' <summary>
    ''' Unsaved Sel and Impr changes, the current row's too, are written before the form goes away.
    ''' </summary>
    Private Sub frmFraEmiAlb_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' DataRow.EndEdit commits the row still being edited so Update sees it. Indexing the table
        ' by the grid row index works because the grid is bound straight to this table and sorting
        ' is disabled.
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        If mFichaChange = True Then
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If
        Me.Dispose()
    End Sub
    Private Sub frmFraEmiAlb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized

        ' This query only sets up the table columns and the grid layout; btnMostrar_Click replaces
        ' its WHERE clause. Its column list must match the two built in btnMostrar_Click, because
        ' the grid code below names these columns.
        strQry = "SELECT Albaranes.Sel,Albaranes.Impr,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum," _
               & "Albaranes.Cl_Id,Albaranes.FP_Id" _
               & " FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id" _
               & " WHERE Albaranes.Alb_Id = 0 ORDER BY Albaranes.Numero"

        ' The adapter shares the application connection ConexionConBD; its select text here is
        ' only the placeholder query.
        daAlbaranes = New OleDbDataAdapter(strQry, ConexionConBD)

        ' Configurar el comando UPDATE de manera explícita.
        cmdUpdate = New OleDbCommand()
        cmdUpdate.Connection = ConexionConBD
        ' OleDb parameters are positional, so the Add calls below must stay in the order Sel,
        ' Impr, Alb_Id to match the three question marks.
        cmdUpdate.CommandText = "UPDATE Albaranes SET Sel = ?, Impr = ? WHERE Alb_Id = ?"

        ' The source column name makes the adapter take each changed row's current Sel value; size
        ' 0 is fine for fixed-size types.
        cmdUpdate.Parameters.Add("Sel", OleDbType.Boolean, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", OleDbType.Boolean, 0, "Impr")

        cmdUpdate.Parameters.Add("Alb_Id", OleDbType.Integer, 0, "Alb_Id")
        daAlbaranes.UpdateCommand = cmdUpdate
        ' Crear y configurar un objeto DataSet.
        dsBase = New DataSet

        daAlbaranes.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' FillSchema creates the table columns even when the placeholder WHERE returns no rows.
        ' The column setup below names those columns and depends on this.
        daAlbaranes.FillSchema(dsBase, SchemaType.Source)

        daAlbaranes.Fill(dsBase, "Albaranes")
        dgvFacturas.DataSource = dsBase
        dgvFacturas.DataMember = dsBase.Tables("Albaranes").TableName

        dgvFacturas.RowHeadersVisible = False
        dgvFacturas.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvFacturas.MultiSelect = False
        dgvFacturas.ReadOnly = False
        dgvFacturas.AllowUserToAddRows = False
        dgvFacturas.AllowUserToDeleteRows = False
        dgvFacturas.AllowUserToResizeColumns = False
        dgvFacturas.AllowUserToResizeRows = False

        ' Every column starts hidden and read-only. Alb_Id, Cl_Id and FP_Id stay hidden but still
        ' present, and mnuEliminarSel_Click reads Alb_Id from its hidden cell.
        For Each Column As DataGridViewColumn In dgvFacturas.Columns
            Column.Visible = False
            Column.ReadOnly = True
        Next
        dgvFacturas.Columns("Sel").ReadOnly = False
        dgvFacturas.Columns("Impr").ReadOnly = False

        dgvFacturas.Columns("Sel").Visible = True
        dgvFacturas.Columns("Sel").Width = 50
        dgvFacturas.Columns("Impr").Visible = True
        dgvFacturas.Columns("Impr").Width = 50

        dgvFacturas.Columns("Numero").Visible = True
        dgvFacturas.Columns("Numero").HeaderText = "Albaran Nº"
        dgvFacturas.Columns("Fecha").Visible = True
        dgvFacturas.Columns("Fecha").Width = 75
        dgvFacturas.Columns("Nombre").Visible = True
        dgvFacturas.Columns("Nombre").Width = 200
        dgvFacturas.Columns("Nombre").HeaderText = "Cliente"
        dgvFacturas.Columns("Importe").Visible = True
        dgvFacturas.Columns("FraNum").Visible = True
        dgvFacturas.Columns("FraNum").HeaderText = "Factura Nº"

        dgvFacturas.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvFacturas.Columns("FraNum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Without sorting, grid row order always equals DataTable row order, which every
        ' Rows(CurrentCell.RowIndex).EndEdit call in this form relies on.
        For Each Column As DataGridViewColumn In dgvFacturas.Columns
            Column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Skipped on an empty grid, where setting the scroll row or CurrentCell to row 0 would
        ' throw.
        If dgvFacturas.RowCount > 0 Then
            Me.dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            dgvFacturas.CurrentCell = dgvFacturas("Numero", 0)
        End If
        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")

        ' Cleared so that value-change events raised while binding and setting up the grid do not
        ' count as unsaved user edits.
        mFichaChange = False
    End Sub
    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        ' The list form is opened modally on its default instance; it reports a choice through the
        ' shared SelectItem flag and regCli record.
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem = True Then
            ' Reset right away so a later picker call does not see a stale choice.
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
    End Sub
    Private Sub txtNumFraIni_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtNumFraIni.KeyDown
        If e.KeyCode = Keys.F3 Then
            ' F3 opens the delivery-note list; only the chosen note's number is copied into the
            ' box.
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem = True Then
                mregAlb = regAlb
                Me.txtNumFraIni.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtNumFraIni_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtNumFraIni.KeyPress
        ' Only digits and Backspace get through, so Val in btnMostrar_Click receives a plain number.
        Dim ValidKeys As String = "1234567890" & vbBack ' Teclas validas 
        If ValidKeys.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    Private Sub txtNumFraFin_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtNumFraFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem = True Then
                mregAlb = regAlb
                Me.txtNumFraFin.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtNumFraFin_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtNumFraFin.KeyPress
        ' Same digits-and-Backspace filter as txtNumFraIni.
        Dim ValidKeys As String = "1234567890" & vbBack ' Teclas validas 
        If ValidKeys.IndexOf(e.KeyChar) = -1 Then e.Handled = True
    End Sub
    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtFechaIni.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem = True Then
                mregAlb = regAlb
                ' F3 only sets the text; FechaInicio follows once Enter is pressed or the box
                ' loses focus.
                Me.txtFechaIni.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtFechaIni.KeyPress
        ' Backspace passes through untouched. Enter rewrites the box with ValCDate's "e" form,
        ' stores the "i" form for the query, and swallows the key.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.txtFechaIni.SelectionLength = 0
            Me.txtFechaIni.Text = ValCDate(Me.txtFechaIni.Text, "e", Now.Date)
            Me.FechaInicio = ValCDate(Me.txtFechaIni.Text, "i", Now.Date)
            e.Handled = True
        Else
            ' Digits and "/" are the only other characters allowed.
            Dim ValidKeys As String = "1234567890/" ' Teclas validas 
            If ValidKeys.IndexOf(e.KeyChar) = -1 Then e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Does the same work as Enter, so tabbing or clicking away also updates FechaInicio.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        Me.txtFechaIni.SelectionLength = 0
        Me.txtFechaIni.Text = ValCDate(Me.txtFechaIni.Text, "e", Now.Date)
        Me.FechaInicio = ValCDate(Me.txtFechaIni.Text, "i", Now.Date)
    End Sub
    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtFechaFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem = True Then
                mregAlb = regAlb
                Me.txtFechaFin.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.txtFechaFin.SelectionLength = 0
            Me.txtFechaFin.Text = ValCDate(Me.txtFechaFin.Text, "e", Now.Date)
            Me.FechaFinal = ValCDate(Me.txtFechaFin.Text, "i", Now.Date)
            e.Handled = True
        Else
            Dim ValidKeys As String = "1234567890/" ' Teclas validas 
            If ValidKeys.IndexOf(e.KeyChar) = -1 Then e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txtFechaIni_LostFocus for the end of the date range.
    ''' </summary>
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        Me.txtFechaFin.SelectionLength = 0
        Me.txtFechaFin.Text = ValCDate(Me.txtFechaFin.Text, "e", Now.Date)
        Me.FechaFinal = ValCDate(Me.txtFechaFin.Text, "i", Now.Date)
    End Sub
    Private Sub dgvFacturas_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvFacturas.CellValueChanged
        ' Sel and Impr are the only writable columns, so any value change here is a flag edit
        ' waiting to be saved.
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Clicking the Sel or Impr header sets that flag on every loaded row and saves at once. A left
    ''' click sets True and any other button sets False; for example, a right click on Impr with 12
    ''' rows clears Impr on all 12. Other headers do nothing.
    ''' </summary>
    Private Sub dgvFacturas_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvFacturas.ColumnHeaderMouseClick
        Dim vSel As Boolean = False
        Dim drAlb As DataRow

        ' Terminar la edición.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()

        If dgvFacturas.Rows.Count = 0 Then
            Return
        Else
            If e.Button = Windows.Forms.MouseButtons.Left Then
                vSel = True
            Else
                vSel = False
            End If
            Try
                Select Case dgvFacturas.Columns.Item(e.ColumnIndex).Name
                    Case "Sel"
                        For Each drAlb In dsBase.Tables("Albaranes").Rows
                            drAlb("Sel") = vSel
                        Next
                        ' Update also writes any other pending flag changes, so mFichaChange can
                        ' be cleared here.
                        daAlbaranes.Update(dsBase, "Albaranes")
                        mFichaChange = False
                        dgvFacturas.Refresh()
                    Case "Impr"
                        For Each drAlb In dsBase.Tables("Albaranes").Rows
                            drAlb("Impr") = vSel
                        Next
                        daAlbaranes.Update(dsBase, "Albaranes")
                        mFichaChange = False
                        dgvFacturas.Refresh()
                End Select
            Catch ex As Exception
                ' On error the message is shown, while the rows keep their new values and
                ' mFichaChange keeps its old state.
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim cmd As OleDbCommand
        Dim strFrom As String
        Dim Importe As Double
        Dim Filtro As Boolean = False

        ' Pending edits, the current row's too, are saved first, because the table is cleared
        ' further down and unsaved flags would be lost.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        If mFichaChange Then
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If

        Try
            strFrom = " FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id"
            ' WHERE is added only when a filter box is checked. Filtro marks that a condition
            ' already exists, so AND goes only between conditions. For example, client 7 plus
            ' selected-only gives " WHERE (Albaranes.Cl_Id = 7) AND (Albaranes.Sel = True)".
            If chkCliente.Checked Or chkNumFacturas.Checked Or chkFechasFacturas.Checked Or chkSelec.Checked Then
                strFrom = strFrom & " WHERE"
                If chkCliente.Checked Then
                    strFrom = strFrom & " (Albaranes.Cl_Id = " & mregCli.Cl_Id & ")"
                    Filtro = True
                End If
                If chkNumFacturas.Checked Then
                    If Filtro Then strFrom = strFrom & " AND"
                    ' Val of an empty box is 0, so a blank end number gives an upper bound of 0.
                    strFrom = strFrom & " (Albaranes.Numero BETWEEN " & Val(Me.txtNumFraIni.Text) & " AND " & Val(Me.txtNumFraFin.Text) & ")"
                    Filtro = True
                End If
                If chkFechasFacturas.Checked Then
                    If Filtro Then strFrom = strFrom & " AND"
                    strFrom = strFrom & " (Albaranes.Fecha BETWEEN #" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    Filtro = True
                End If
                If chkSelec.Checked Then
                    If Filtro Then strFrom = strFrom & " AND"
                    strFrom = strFrom & " (Albaranes.Sel = True)"
                    Filtro = True
                End If
            End If

            ' The total uses the same strFrom as the grid query, so the amount label always
            ' matches the rows that are loaded.
            strQry = "SELECT sum(Albaranes.Importe) as Total" & strFrom
            cmd = New OleDbCommand(strQry, ConexionConBD)
            ' Open connection.
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            Importe = ValCDbl(cmd.ExecuteScalar)
            cmd.Dispose()
            Me.lblImporte.Text = Format(Importe, "#,##0.00")

            ' Cleared before Fill so rows that no longer match the filter do not stay in the
            ' table.
            dsBase.Tables("Albaranes").Rows.Clear()
            strQry = "SELECT Albaranes.Sel,Albaranes.Impr,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum," _
               & "Albaranes.Cl_Id,Albaranes.FP_Id" & strFrom & " ORDER BY Albaranes.Numero"

            ' Filtro is True exactly when strFrom already holds a WHERE, because every checked box
            ' sets it. That decides whether the extra Sel condition is joined with AND or starts a
            ' new WHERE. When chkSelec is checked, strQry already has that condition and is
            ' reused.
            If chkSelec.Checked Then
                strQryImpr = strQry
            Else
                If Filtro Then
                    strFrom = strFrom & " AND (Albaranes.Sel = True)"
                Else
                    strFrom = strFrom & " WHERE (Albaranes.Sel = True)"
                End If
                strQryImpr = "SELECT Albaranes.Sel,Albaranes.Impr,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum," _
               & "Albaranes.Cl_Id,Albaranes.FP_Id" & strFrom & " ORDER BY Albaranes.Numero"
            End If

            ' Only the select text changes; cmdUpdate stays attached, so later saves still write
            ' just the flags.
            daAlbaranes.SelectCommand.CommandText = strQry
            daAlbaranes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daAlbaranes.FillSchema(dsBase, SchemaType.Source)
            ' Fill the data set.
            daAlbaranes.Fill(dsBase, "Albaranes")

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Clean up.
            If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()
        End Try
    End Sub
    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Clientes"
            frmFraListados.ShowDialog()
            If SelectItem = True Then
                SelectItem = False
                mregCli = regCli
                txtCliente.Text = mregCli.Nombre
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Any key press opens the client picker and is then swallowed, so the box only ever shows a
    ''' name chosen from the list.
    ''' </summary>
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem = True Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
        e.Handled = True
    End Sub
    Private Sub mnuEliminarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEliminarSel.Click
        Dim strMsg As String
        If dgvFacturas.Rows.Count = 0 Then
            Exit Sub
        End If
        ' Terminar la edición.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' Pending flags are saved first, because the loop below reads Sel and a reload follows.
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If
        strMsg = "¿Desea Eliminar los Albaranes Seleccionados?" + vbCrLf + vbCrLf _
               + "¡Atención! Si se eliminan todos los Albaranes de una Factura, " + vbCrLf _
               + "esta se queda vacia, pero NO se Elimina."
        If MsgBox(strMsg, MsgBoxStyle.YesNo) = vbNo Then
            Exit Sub
        End If

        ' The message form is modeless, and DoEvents lets it paint before the deletion loop ties
        ' up the UI thread.
        frmFraMensaje.lblMensaje.Text = "Eliminando los Albaranes." + vbCrLf + vbCrLf + "¡Espere por favor!"
        frmFraMensaje.Show()
        Application.DoEvents()

        ' Each grid row with Sel checked is passed to EliminarAlbaran by its hidden Alb_Id. The
        ' deletions bypass the adapter, so btnMostrar_Click reloads the grid and total afterwards.
        For Each objDgvRow As DataGridViewRow In dgvFacturas.Rows
            If objDgvRow.Cells("Sel").Value = True Then
                EliminarAlbaran(0, objDgvRow.Cells("Alb_Id").Value)
            End If
        Next

        btnMostrar_Click(Nothing, Nothing)
        frmFraMensaje.Close()
        Exit Sub
    End Sub
    Private Sub mnuImpEmitir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpEmitir.Click
        ' Terminar la edición.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If
        Application.DoEvents()

        ' Prints the Sel = True subset of the last filter built by btnMostrar_Click.
        frmFraImpresos.QryDs = strQryImpr
        frmFraImpresos.PrintDoc = "EmiAlbaranes"

        ' Show does not block, so the grid is reloaded right after the print form opens, not after
        ' it closes.
        frmFraImpresos.Show()
        btnMostrar_Click(Nothing, Nothing)

        Exit Sub

    End Sub
    Private Sub mnuImpListado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpListado.Click
        ' Terminar la edición.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Albaranes").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If
        Application.DoEvents()

        ' Lists every row of the last filter, whatever its Sel flag, using the grid query.
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "ListAlbaranes"
        frmFraImpresos.Show()

        Exit Sub

    End Sub
    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        ' Closing raises FormClosing, which saves any pending flag edits.
        Me.Close()
    End Sub

End Class
