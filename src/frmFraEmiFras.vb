' Lists invoices joined with their client's name in a grid and lets the user filter them by
' client, invoice-number range, date range and the "Sel" mark, showing the summed amount of the
' filtered set. Only the Sel and Impr checkbox columns are editable, and the adapter's single
' UPDATE command writes just those two flags back by Fra_Id. Grid edits raise mFichaChange, and
' each path that reloads, deletes, prints or closes first flushes the pending edit and calls
' Update when the flag is set. btnMostrar_Click builds a shared FROM/WHERE tail that feeds the
' total, the grid query (strQry) and the print query (strQryImpr), which the print menus hand to
' frmFraImpresos. Client and invoice lookups go through the modal frmFraListados, which reports a
' pick through the shared SelectItem flag and regCli/regFra.
Imports System.Data.OleDb

Public Class frmFraEmiFras

    'Declare las variables necesarias
    Dim dsBase As DataSet
    Dim daFacturas As OleDbDataAdapter
    Dim cmdUpdate As OleDbCommand
    Dim cmdInsert As OleDbCommand
    Dim cmdDelete As OleDbCommand
    Dim mAntReg As Long
    ''' <summary>
    ''' Set by CellValueChanged and cleared after each daFacturas.Update; every save path checks it,
    ''' so the database is written only when a mark has changed.
    ''' </summary>
    Dim mFichaChange As Boolean
    Dim mFichaNew As Boolean
    Dim mregRec As datRec
    Dim mregCli As datCli
    Dim mregER As datER
    Dim mregERIns As datER
    Dim mregFra As datFra
    Dim mregInsCli As datCli
    Dim mregProd As datProd
    Dim mregFam As datFam
    Dim mregAlb As datAlb

    ''' <summary>
    ''' Filled from ValCDate in "i" form when the date boxes get Enter or lose focus, then spliced
    ''' between # delimiters in the date filter; they stay Nothing until those boxes are visited.
    ''' </summary>
    Dim FechaInicio As String
    Dim FechaFinal As String

    ''' <summary>
    ''' After btnMostrar_Click, strQry holds the grid query used by the listing print, and
    ''' strQryImpr, set only there, holds the query used by the emit print.
    ''' </summary>
    Dim strQry As String
    Dim strQryImpr As String

    Private Sub frmFraEmiFras_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Actualice la base de datos al salir, la fila actual también
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' Ending the grid edit pushes the cell into its DataRow, and DataRow.EndEdit commits it so
        ' Update sees the change. Grid row indexes match table rows because Load makes every
        ' column NotSortable and rows can't be added or deleted.
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsBase.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        If mFichaChange Then
            'Actualice la base de datosS
            daFacturas.Update(dsBase, "Facturas")
            mFichaChange = False
        End If

        ' Disposing here means the next opening builds a new instance, which runs Load again.
        Me.Dispose()
    End Sub

    Private Sub frmFraEmiFras_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized

        'Declare las variables necesarias
        Dim myCol As DataGridViewColumn

        ' Only rows with Fra_Id = 0 are loaded at first; this mainly gives the grid its columns
        ' until btnMostrar_Click supplies real filters.
        strQry = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Nombre,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id" & _
        " FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id" & _
        " WHERE Facturas.Fra_Id = 0" & _
        " ORDER BY Facturas.Numero"

        'Prepare el adaptador de datos
        daFacturas = New OleDbDataAdapter(strQry, ConexionConBD)

        'Cree comandos
        cmdUpdate = New OleDbCommand

        cmdUpdate.Connection = ConexionConBD
        ' OleDb binds ? placeholders by position, so the parameters are added in the same order as
        ' the placeholders. Each one takes its value from the DataRow column named as its source
        ' column.
        cmdUpdate.CommandText = "UPDATE Facturas SET " & _
                        "Sel = ?, Impr = ? WHERE Fra_Id = ?"
        cmdUpdate.Parameters.Add("Sel", OleDbType.Boolean, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", OleDbType.Boolean, 0, "Impr")
        cmdUpdate.Parameters.Add("Fra_Id", OleDbType.Integer, 0, "Fra_Id")

        'Enlace los comandos al DataAdapter
        daFacturas.UpdateCommand = cmdUpdate

        'Prepare el dataset
        dsBase = New DataSet

        ' AddWithKey plus FillSchema bring the table's primary key into the DataSet, so Fill
        ' merges rows by key and Update can locate each modified row.
        daFacturas.MissingSchemaAction = MissingSchemaAction.AddWithKey
        'Rellene la Información del schema
        daFacturas.FillSchema(dsBase, SchemaType.Source)
        'Obtenga la información
        daFacturas.Fill(dsBase, "Facturas")

        'Relectione la fuente de datos
        dgvFacturas.DataSource = dsBase
        dgvFacturas.DataMember = dsBase.Tables("Facturas").TableName
        dgvFacturas.RowHeadersVisible = False

        With dgvFacturas
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .ReadOnly = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
        End With

        ' Every column is first hidden and locked; the block below then shows the wanted ones and
        ' unlocks only Sel and Impr.
        For Each myCol In dgvFacturas.Columns
            myCol.Visible = False
            myCol.ReadOnly = True
        Next

        dgvFacturas.Columns("Sel").ReadOnly = False
        dgvFacturas.Columns("Impr").ReadOnly = False

        dgvFacturas.Columns("Sel").Visible = True
        dgvFacturas.Columns("Sel").Width = 50

        dgvFacturas.Columns("Impr").Visible = True
        dgvFacturas.Columns("Impr").Width = 50

        dgvFacturas.Columns("Numero").Visible = True
        dgvFacturas.Columns("Numero").HeaderText = "Factura Nº"

        dgvFacturas.Columns("Fecha").Visible = True
        dgvFacturas.Columns("Fecha").Width = 75

        dgvFacturas.Columns("Nombre").Visible = True
        dgvFacturas.Columns("Nombre").Width = 200
        dgvFacturas.Columns("Nombre").HeaderText = "Cliente"

        dgvFacturas.Columns("Importe").Visible = True

        dgvFacturas.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Shows amounts with thousands separators and two decimals, e.g. 1234.5 as "1,234.50"
        ' under an English culture.
        dgvFacturas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        For Each myCol In dgvFacturas.Columns
            myCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Only when rows exist, since dgvFacturas("Numero", 0) would fail on an empty grid.
        If dgvFacturas.RowCount > 0 Then
            dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            dgvFacturas.CurrentCell = dgvFacturas("Numero", 0)
        End If

        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")

        ' Cleared after binding, so only changes made from here on cause a write.
        mFichaChange = False

    End Sub

    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click

        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()

        ' frmFraListados sets the shared SelectItem and regCli when a client is picked. The flag
        ' is reset so a later dialog isn't mistaken for a pick. mregCli then feeds the client
        ' filter in btnMostrar_Click.
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If

    End Sub

    Private Sub txtNumFraIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraIni.KeyDown
        ' F3 opens the invoice list, and the chosen invoice's number becomes the start of the
        ' number range; Handled stops F3 from reaching the text box.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()

            If SelectItem Then
                mregFra = regFra
                txtNumFraIni.Text = mregFra.numero
                SelectItem = False
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits and Backspace pass, so Val below reads a whole number.
    ''' </summary>
    Private Sub txtNumFraIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraIni.KeyPress
        Dim strPermitido As String

        ' vbBack is included so Backspace still deletes. Any other key, such as Enter, a minus
        ' sign or a letter, is swallowed.
        strPermitido = "1234567890" & vbBack

        If strPermitido.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumFraFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraFin.KeyDown
        ' Same F3 lookup as the start box, filling the end of the number range.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()

            If SelectItem Then
                mregFra = regFra
                txtNumFraFin.Text = mregFra.numero
                SelectItem = False
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as the start box.
    ''' </summary>
    Private Sub txtNumFraFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraFin.KeyPress
        Dim strPermitido As String

        strPermitido = "1234567890" & vbBack

        If strPermitido.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub


    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown
        ' Fills the box with the chosen invoice's date. FechaInicio is only set later, on Enter or
        ' when the box loses focus.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()

            If SelectItem Then
                mregFra = regFra
                txtFechaIni.Text = mregFra.fecha
                SelectItem = False
            End If

            e.Handled = True
        End If
    End Sub

    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        Dim strPermitido As String

        ' Backspace is let through before the character filter, which doesn't list it.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        ' Enter normalises the text: ValCDate's "e" form is shown in the box and its "i" form is
        ' kept for the query, with today's date as the third argument.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaIni.SelectionLength = 0
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
            e.Handled = True
            Exit Sub
        End If

        ' Only digits and "/" may be typed into a date.
        strPermitido = "1234567890/"

        If strPermitido.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Repeats the Enter normalisation, so FechaInicio is also set when the user tabs or clicks
    ''' away.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
    End Sub

    ''' <summary>
    ''' Same F3 lookup for the end date.
    ''' </summary>
    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()

            If SelectItem Then
                mregFra = regFra
                txtFechaFin.Text = mregFra.fecha
                SelectItem = False
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same key handling as txtFechaIni_KeyPress, feeding FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        Dim strPermitido As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
            e.Handled = True
            Exit Sub
        End If

        strPermitido = "1234567890/"

        If strPermitido.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets FechaFinal when the user leaves the box without pressing Enter.
    ''' </summary>
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
    End Sub


    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim myQry As String
        Dim cmdSelect As OleDbCommand
        Dim mImporte As Double
        ' Tells each later condition whether one is already in the WHERE clause, so it is prefixed
        ' with AND.
        Dim blnWhere As Boolean = False

        ' Unsaved marks, the current row's too, are written before Rows.Clear below, which would
        ' discard them.
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' The flush has to come before Rows.Clear below, which would otherwise discard marks that
        ' were never saved.
        If Not IsNothing(dgvFacturas.CurrentCell) Then dsBase.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
        If mFichaChange Then
            'Actualice la base de datosS
            daFacturas.Update(dsBase, "Facturas")
            mFichaChange = False
        End If

        'Obtenga el Total de Facturas
        Try
            ' This FROM/WHERE tail is reused for the total, the grid and the print query, so all
            ' three cover the same invoices.
            myQry = " FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id"

            ' Example: with only client 7 and "Sel" checked, the tail becomes " FROM ... WHERE
            ' (Facturas.Cl_Id = 7) AND (Facturas.Sel = True)".
            If chkCliente.Checked Or _
                chkNumFacturas.Checked Or _
                chkFechasFacturas.Checked Or _
                chkSelec.Checked Then

                myQry = myQry & " WHERE"

                If chkCliente.Checked Then
                    myQry = myQry & " (Facturas.Cl_Id = " & mregCli.Cl_Id & ")"
                    blnWhere = True
                End If

                If chkNumFacturas.Checked Then
                    If blnWhere Then myQry = myQry & " AND"
                    ' Val reads leading digits, and an empty box gives 0, so that bound becomes 0.
                    myQry = myQry & " (Facturas.Numero BETWEEN " & CLng(Val(txtNumFraIni.Text)) & " AND " & CLng(Val(txtNumFraFin.Text)) & ")"
                    blnWhere = True
                End If

                If chkFechasFacturas.Checked Then
                    If blnWhere Then myQry = myQry & " AND"
                    ' The # delimiters make Access date literals from the "i" form kept in
                    ' FechaInicio and FechaFinal.
                    myQry = myQry & " (Facturas.Fecha BETWEEN #" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    blnWhere = True
                End If

                If chkSelec.Checked Then
                    If blnWhere Then myQry = myQry & " AND"
                    myQry = myQry & " (Facturas.Sel = True)"
                    blnWhere = True
                End If

            End If

            ' Sums Importe over the same filtered join, and ValCDbl turns the single ExecuteScalar
            ' result into a Double.
            strQry = "SELECT sum(Facturas.Importe) as Total" & myQry

            cmdSelect = New OleDbCommand(strQry, ConexionConBD)

            ' Opened only if closed, and closed after the Try block. The Catch doesn't rethrow, so
            ' that close is still reached after an error.
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()

            mImporte = ValCDbl(cmdSelect.ExecuteScalar)
            cmdSelect.Dispose()

            lblImporte.Text = Format(mImporte, "#,##0.00")


            ' Clearing first keeps rows that no longer match the filter from staying in the grid,
            ' since Fill only adds or merges rows.
            dsBase.Tables("Facturas").Rows.Clear()

            'Redefina la instrucción de arranque SELECT
            strQry = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Nombre,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id"

            strQry = strQry & myQry & " ORDER BY Facturas.Numero"

            'Reejecute la consulta y los cálculos
            'Si es necesario cambie el WHERE
            If chkSelec.Checked Then
                'Imprime y muestra todos los seleccionados
                strQryImpr = strQry
            Else
                'Imprime y muestra sólo los seleccionados
                If blnWhere Then
                    myQry = myQry & " AND (Facturas.Sel = True)"
                Else
                    myQry = myQry & " WHERE (Facturas.Sel = True)"
                End If

                'Rearme instrucción SELECT
                strQryImpr = "SELECT Facturas.Sel,Facturas.Impr,Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Nombre,Facturas.Importe,Facturas.Cl_Id,Facturas.FP_Id"

                strQryImpr = strQryImpr & myQry & " ORDER BY Facturas.Numero"

            End If

            ' Only the SELECT text changes; the UPDATE command set in Load stays bound to the same
            ' adapter.
            daFacturas.SelectCommand.CommandText = strQry

            daFacturas.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daFacturas.FillSchema(dsBase, SchemaType.Source)

            daFacturas.Fill(dsBase, "Facturas")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try

        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

    End Sub


    Private Sub dgvFacturas_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFacturas.CellValueChanged
        ' Raises the flag that the save paths check before calling daFacturas.Update.
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Clicking the Sel or Impr header sets that flag on every loaded row, true with the left
    ''' button and false with any other, and writes it at once.
    ''' </summary>
    Private Sub dgvFacturas_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvFacturas.ColumnHeaderMouseClick
        Dim mValor As Boolean = False

        'Termine las ediciones pendientes
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()

        ' An empty grid has nothing to mark.
        If dgvFacturas.Rows.Count = 0 Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Left Then
            mValor = True
        Else
            mValor = False
        End If

        Try
            ' Headers of other columns do nothing.
            Select Case dgvFacturas.Columns(e.ColumnIndex).Name
                Case "Sel"

                    For Each dr As DataRow In dsBase.Tables("Facturas").Rows
                        dr.Item("Sel") = mValor
                    Next

                    ' Update writes every modified row through the Sel/Impr UPDATE, then the flag
                    ' is cleared because nothing is pending.
                    daFacturas.Update(dsBase, "Facturas")
                    mFichaChange = False

                    dgvFacturas.Refresh()

                Case "Impr"

                    For Each dr As DataRow In dsBase.Tables("Facturas").Rows
                        dr.Item("Impr") = mValor
                    Next

                    daFacturas.Update(dsBase, "Facturas")
                    mFichaChange = False

                    dgvFacturas.Refresh()

            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub

    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        ' F3 opens the client list, the same lookup as btnListClientes_Click.
        If e.KeyCode = Keys.F3 Then
            'Cliente
            frmFraListados.Listado = "Clientes"
            frmFraListados.ShowDialog()

            If SelectItem Then
                SelectItem = False
                mregCli = regCli
                txtCliente.Text = mregCli.Nombre
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any character key opens the client list and is then discarded, so the box only ever holds a
    ''' chosen client's name.
    ''' </summary>
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        'Cliente

        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If

        e.Handled = True
    End Sub

    Private Sub mnuEliminarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEliminarSel.Click
        If dgvFacturas.Rows.Count = 0 Then Exit Sub

        'Termine las ediciones pendientes
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' Marks ticked just before choosing the menu are saved first, so the loop below sees them.
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daFacturas.Update(dsBase, "Facturas")
            mFichaChange = False
        End If

        If MsgBox("¿Desea Eliminar las Facturas Seleccionadas?", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then Exit Sub

        Application.DoEvents()

        For Each dgvRow As DataGridViewRow In dgvFacturas.Rows
            ' Reads Sel from the grid cell. A ticked row is deleted by EliminarFacturaAlbaranes or
            ' EliminarFactura, depending on chkDelAlbaranes, with chkDelVtos passed through.
            If dgvRow.Cells.Item("Sel").Value = True Then
                'Elimine la Factura
                If chkDelAlbaranes.Checked Then
                    EliminarFacturaAlbaranes(0, dgvRow.Cells.Item("Fra_Id").Value, chkDelVtos.Checked)
                Else
                    EliminarFactura(0, dgvRow.Cells.Item("Fra_Id").Value, chkDelVtos.Checked)
                End If
            End If
        Next

        ' Reruns the current filters, so deleted invoices drop out and the total is recalculated.
        btnMostrar_Click(Nothing, Nothing)

    End Sub


    Private Sub mnuImpEmitir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpEmitir.Click
        'Termine las ediciones pendientes
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        ' Saves pending marks before printing so the print query reads current Sel and Impr
        ' values.
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daFacturas.Update(dsBase, "Facturas")
            mFichaChange = False
        End If

        Application.DoEvents()

        ' strQryImpr covers only marked invoices unless "Sel" was already a filter. The print form
        ' is shown modeless, and the grid is then reloaded.
        frmFraImpresos.QryDs = strQryImpr
        frmFraImpresos.PrintDoc = "EmiFacturas"
        frmFraImpresos.Show()
        btnMostrar_Click(Nothing, Nothing)
    End Sub


    Private Sub mnuImpListado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpListado.Click
        'Termine las ediciones pendientes
        If dgvFacturas.IsCurrentCellInEditMode Then dgvFacturas.EndEdit()
        If mFichaChange Then
            If Not IsNothing(dgvFacturas.CurrentCell) Then
                dsBase.Tables("Facturas").Rows(dgvFacturas.CurrentCell.RowIndex).EndEdit()
            End If
            daFacturas.Update(dsBase, "Facturas")
            mFichaChange = False
        End If

        Application.DoEvents()

        ' The listing prints exactly the rows of the current grid query.
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "ListFacturas"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        ' Close runs FormClosing, which saves pending marks and disposes the form.
        Me.Close()
    End Sub
End Class
