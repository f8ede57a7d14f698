' Windows Forms screen that lists receipts joined with their client and receipt state, filters and
' totals them, lets the user tick the Sel and Impr flags or stamp a due date and state onto rows,
' deletes them and hands queries to a print form. One OleDbDataAdapter, daRecibos, with hand-built
' UPDATE, INSERT and DELETE commands, fills the shared dsBase table "Recibos" that the grid is
' bound to, and every save goes through its Update. Load builds the adapter and the grid layout,
' btnMostrar_Click rebuilds the WHERE clause from the check boxes and refills the table, and
' RowEnter copies the current row into the detail boxes. Picker dialogs return their choice
' through the shared SelectItem flag and regFra, regCli or regER, which handlers copy into the
' form's own fields. mFichaChange marks unsaved grid edits, and the close, reload, print and
' delete paths save them before the rows can be lost.
Imports System.Data.OleDb

Public Class frmFraRecibos

    Private dsBase As DataSet              'Aqui tenemos los datos de la BBDD
    Private daRecibos As OleDbDataAdapter
    Private daConceptos As OleDbDataAdapter

    Private cmdUpdate As OleDbCommand
    Private cmdInsert As OleDbCommand
    Private cmdDelete As OleDbCommand

    Private mAntReg As Long
    ''' <summary>
    ''' Set by any grid cell change and cleared after each daRecibos.Update, so the close, reload
    ''' and bulk menu paths write to the database only when something was edited.
    ''' </summary>
    Private mFichaChange As Boolean
    Private mFichaNew As Boolean
    Private mregRec As datRec
    ''' <summary>
    ''' Client chosen for the Cliente filter; its Cl_Id goes into the WHERE clause built by
    ''' btnMostrar_Click.
    ''' </summary>
    Private mregCli As datCli
    ''' <summary>
    ''' Receipt state chosen for the Estado filter.
    ''' </summary>
    Private mregER As datER
    ''' <summary>
    ''' Receipt state stamped onto rows by clicking their ERNombre cell; it is filled only by a pick
    ''' through txtInsEstado or btnListInsEstado.
    ''' </summary>
    Private mregERIns As datER
    ''' <summary>
    ''' Invoice chosen for the Factura filter.
    ''' </summary>
    Private mregFra As datFra
    ''' <summary>
    ''' Client picked from the toolstrip list; it is only shown in the detail boxes.
    ''' </summary>
    Private mregInsCli As datCli
    ''' <summary>
    ''' Date range kept as text and shared by both the issue-date and due-date filters; Load sets it
    ''' to the current calendar year and the date boxes overwrite it.
    ''' </summary>
    Private FechaInicio As String
    Private FechaFinal As String
    ''' <summary>
    ''' Last row query loaded into the grid; the listing and remittance print menus pass it on
    ''' unchanged.
    ''' </summary>
    Private strQry As String
    ''' <summary>
    ''' Row query restricted to rows with Sel ticked, built only by btnMostrar_Click and used by
    ''' mnuImpSel_Click.
    ''' </summary>
    Private strQryImpr As String

    Private Sub frmFraRecibos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Pending grid edits, the current row's too, are saved before the form closes.
        If dgvRecibos.IsCurrentCellInEditMode Then dgvRecibos.EndEdit()
        If Not IsNothing(dgvRecibos.CurrentCell) Then dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentCell.RowIndex).EndEdit()
        If mFichaChange Then
            daRecibos.Update(dsBase, "Recibos")
            mFichaChange = False
        End If

        Me.Dispose()

    End Sub

    Private Sub frmFraRecibos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Opens as a maximized child of the MDIFra main window.
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized

        'Set the select command of the data adapter.
        strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,"
        ' CliNombre and ERNombre are aliases because both Clientes and EstRec have a Nombre
        ' column; the grid and RowEnter look these columns up by the alias.
        strQry += "Clientes.Cl_Id,Clientes.Nombre AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,"
        strQry += "Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,"
        strQry += "Clientes.NIF,Clientes.BIC,Clientes.IBAN,"
        strQry += "Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,"
        strQry += "Recibos.Fra_Id"
        ' Access-style nesting joins Recibos to Clientes inside the parentheses and then to
        ' EstRec, so only receipts with both a matching client and a matching state appear.
        strQry += " FROM EstRec INNER JOIN"
        strQry += "(Recibos INNER JOIN Clientes"
        strQry += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
        strQry += " ON Recibos.ER_Id = EstRec.ER_Id"
        ' Rec_Id = 0 limits the first query to rows with that id; the table takes its columns and
        ' key from it, and the rows the user works with arrive when btnMostrar_Click swaps in its
        ' own query.
        strQry += " WHERE Recibos.Rec_Id = 0"
        strQry += " ORDER BY Recibos.Vto"
        daRecibos = New OleDbDataAdapter(strQry, ConexionConBD)

        cmdUpdate = New OleDbCommand
        cmdUpdate.Connection = ConexionConBD
        ' OleDb parameters are positional, so the Add calls below must follow the order of the ?
        ' marks, not their names; each one is mapped to the DataTable column read from the changed
        ' row.
        cmdUpdate.CommandText = "UPDATE Recibos SET Numero = ?, Cl_Id = ?, Importe = ?, " & _
          "Fecha = ?, Vto = ?, NPlazo = ?, TPlazo = ?, Sel = ?, Impr = ?, ER_Id = ? WHERE Rec_Id = ?"
        cmdUpdate.Parameters.Add("Numero", OleDbType.VarWChar, 0, "Numero")
        cmdUpdate.Parameters.Add("Cl_Id", OleDbType.Integer, 0, "Cl_Id")
        cmdUpdate.Parameters.Add("Importe", OleDbType.Double, 0, "Importe")
        cmdUpdate.Parameters.Add("Fecha", OleDbType.Date, 0, "Fecha")
        cmdUpdate.Parameters.Add("Vto", OleDbType.Date, 0, "Vto")
        cmdUpdate.Parameters.Add("NPlazo", OleDbType.SmallInt, 0, "NPlazo")
        cmdUpdate.Parameters.Add("TPlazo", OleDbType.SmallInt, 0, "TPlazo")
        cmdUpdate.Parameters.Add("Sel", OleDbType.Boolean, 0, "Sel")
        cmdUpdate.Parameters.Add("Impr", OleDbType.Boolean, 0, "Impr")
        cmdUpdate.Parameters.Add("ER_Id", OleDbType.Integer, 0, "ER_Id")
        ' Rec_Id comes last to feed the WHERE; only Recibos columns are written back, so the
        ' joined client fields and ERNombre live only in the DataTable and a state change is
        ' stored through ER_Id alone.
        cmdUpdate.Parameters.Add("Rec_Id", OleDbType.Integer, 0, "Rec_Id")
        daRecibos.UpdateCommand = cmdUpdate

        cmdInsert = New OleDbCommand
        cmdInsert.Connection = ConexionConBD
        ' Thirteen positional parameters follow for the thirteen ? marks, in the same order as the
        ' column list.
        cmdInsert.CommandText = "INSERT INTO Recibos (" & _
            "Numero, Cl_Id, Fra_Id, Importe, Lugar, Fecha, Vto, NPlazo, TPlazo, Sel, Impr, ER_Id, Obs" & _
            ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        cmdInsert.Parameters.Add("Numero", OleDbType.VarWChar)
        cmdInsert.Parameters.Add("Cl_Id", OleDbType.Integer)
        cmdInsert.Parameters.Add("Fra_Id", OleDbType.Integer)
        cmdInsert.Parameters.Add("Importe", OleDbType.Double)
        cmdInsert.Parameters.Add("Lugar", OleDbType.VarWChar)
        cmdInsert.Parameters.Add("Fecha", OleDbType.Date)
        cmdInsert.Parameters.Add("Vto", OleDbType.Date)
        cmdInsert.Parameters.Add("NPlazo", OleDbType.SmallInt)
        cmdInsert.Parameters.Add("TPlazo", OleDbType.SmallInt)
        cmdInsert.Parameters.Add("Sel", OleDbType.Boolean)
        cmdInsert.Parameters.Add("Impr", OleDbType.Boolean)
        cmdInsert.Parameters.Add("ER_Id", OleDbType.Integer)
        cmdInsert.Parameters.Add("Obs", OleDbType.VarWChar)
        daRecibos.InsertCommand = cmdInsert

        cmdDelete = New OleDbCommand
        cmdDelete.Connection = ConexionConBD
        cmdDelete.CommandText = "DELETE FROM Recibos WHERE Rec_Id = ?"
        ' Rows marked Deleted by ReciboEliminar or mnuEliminarSel_Click are removed by their
        ' Rec_Id through this command.
        cmdDelete.Parameters.Add("Rec_Id", OleDbType.Integer, 0, "Rec_Id")
        daRecibos.DeleteCommand = cmdDelete

        dsBase = New DataSet

        'Fill the dataset with schema.
        daRecibos.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' FillSchema with AddWithKey copies column types and the source's primary key into the
        ' table before Fill loads the rows.
        daRecibos.FillSchema(dsBase, SchemaType.Source)
        daRecibos.Fill(dsBase, "Recibos")
        ' Columns are made NotSortable below, so grid row indexes stay in the table's row order,
        ' which the handlers rely on when they index dsBase rows by RowIndex.
        dgvRecibos.DataSource = dsBase
        dgvRecibos.DataMember = dsBase.Tables("Recibos").TableName()
        dgvRecibos.RowHeadersVisible = False

        dgvRecibos.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvRecibos.MultiSelect = False
        ' The grid stays editable, but the loop below makes every column read-only, so only the
        ' Sel and Impr check boxes can be changed by the user.
        dgvRecibos.ReadOnly = False
        dgvRecibos.AllowUserToAddRows = False
        dgvRecibos.AllowUserToDeleteRows = False
        dgvRecibos.AllowUserToResizeColumns = False
        dgvRecibos.AllowUserToResizeRows = False
        For Each column As DataGridViewColumn In dgvRecibos.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Every column starts hidden and read-only and the lines that follow reveal the display
        ' set, so a column added to the query stays hidden unless it is listed here.
        For Each column As DataGridViewColumn In dgvRecibos.Columns
            column.Visible = False
            column.ReadOnly = True
        Next

        dgvRecibos.Columns("Sel").ReadOnly = False
        dgvRecibos.Columns("Impr").ReadOnly = False

        dgvRecibos.Columns("Sel").Visible = True
        dgvRecibos.Columns("Sel").Width = 25
        dgvRecibos.Columns("Impr").Visible = True
        dgvRecibos.Columns("Impr").Width = 25

        dgvRecibos.Columns("Numero").Visible = True

        dgvRecibos.Columns("NPlazo").Visible = True
        dgvRecibos.Columns("NPlazo").Width = 25
        dgvRecibos.Columns("TPlazo").Visible = True
        dgvRecibos.Columns("TPlazo").Width = 25

        'Informacion del cliente asociado
        dgvRecibos.Columns("CliNombre").Visible = True
        dgvRecibos.Columns("CliNombre").Width = 150

        'Informacion de cada recibo
        dgvRecibos.Columns("Importe").Visible = True
        dgvRecibos.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvRecibos.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvRecibos.Columns("Fecha").Visible = True
        dgvRecibos.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgvRecibos.Columns("Vto").Visible = True
        dgvRecibos.Columns("Vto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        'Informacion del estado del rebibo
        dgvRecibos.Columns("ERNombre").Visible = True
        dgvRecibos.Columns("ERNombre").HeaderText = "Estado"

        ' Setting a current cell on an empty grid would throw, so the first Sel cell is selected
        ' only when rows exist.
        If dgvRecibos.RowCount > 0 Then
            dgvRecibos.FirstDisplayedScrollingRowIndex = 0
            dgvRecibos.CurrentCell = dgvRecibos.Item("Sel", 0)
        End If

        ToolStrip1.Visible = False
        rEmpNIF.Text = regEmp.NIF
        rEmpNombre.Text = regEmp.Nombre
        rEmpDireccion.Text = regEmp.Direccion
        With ToolTipbtnListFacturas
            .SetToolTip(btnListFacturas, "Listado de Facturas")
        End With
        With ToolTipbtnListClientes
            .SetToolTip(btnListClientes, "Listado de Clientes")
        End With
        With ToolTipbtnListEstado
            .SetToolTip(btnListEstado, "Listado Estados de Recibos")
        End With
        With ToolTipbtnListInsEstado
            .SetToolTip(btnListInsEstado, "Listado Estados de Recibos")
        End With

        mFichaChange = False
        lblEstRec.Text = ""

        ' The strings are written day first, so the default range runs from the first of January
        ' to the thirty-first of December of the current year.
        FechaInicio = "01/01/" & Now.Year.ToString
        FechaFinal = "31/12/" & Now.Year.ToString

        txtFechaIni.Text = FechaInicio
        txtFechaFin.Text = FechaFinal

        rNumero.MaxLength = 8
        rNPlazo.MaxLength = 2
        rTPlazo.MaxLength = 2
        rLugar.MaxLength = 30
        rFecha.MaxLength = 10
        rVto.MaxLength = 10

        ' The detail boxes are display only; RowEnter and the toolstrip client pick fill them.
        rNumero.ReadOnly = True
        rNPlazo.ReadOnly = True
        rTPlazo.ReadOnly = True
        rLugar.ReadOnly = True
        rImporte.ReadOnly = True
        rFecha.ReadOnly = True
        rVto.ReadOnly = True
        rBanco.ReadOnly = True
        rBIC.ReadOnly = True
        rIBAN.ReadOnly = True
        rCliNIF.ReadOnly = True
        rCliNombre.ReadOnly = True
        rCliDireccion.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Clicking a cell stamps values from the insert panel onto that row: a due date when
    ''' chkInsFechaVto is ticked and txtInsFechaVto is filled, a state when chkInsEstado is ticked
    ''' and a state has been picked.
    ''' </summary>
    Private Sub dgvRecibos_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvRecibos.CellMouseUp
        Dim mfecha As Date

        If dgvRecibos.Rows.Count = 0 Then Exit Sub 'Si no hay filas salir
        ' Header clicks arrive with RowIndex -1 and are handled by ColumnHeaderMouseClick instead.
        If e.RowIndex < 0 Then Exit Sub '# Click cabecera

        If dgvRecibos.Columns(e.ColumnIndex).Name = "Vto" Then      'Se utiliza para añadir recibos 
            If chkInsFechaVto.Checked Then
                If txtInsFechaVto.Text <> "" Then
                    ' The text is converted to Date implicitly, under the current culture.
                    mfecha = txtInsFechaVto.Text
                    ' Writing the cell changes the bound DataRow; the value reaches the database
                    ' on the next daRecibos.Update.
                    dgvRecibos.Item("Vto", e.RowIndex).Value = mfecha
                End If
            End If
        End If

        If dgvRecibos.Columns(e.ColumnIndex).Name = "ERNombre" Then
            If chkInsEstado.Checked Then
                ' An ER_Id above zero stands for a state having been picked; before that the row
                ' is left alone.
                If mregERIns.ER_Id > 0 Then
                    ' ERNombre is only shown, while ER_Id is the column the UPDATE command writes,
                    ' so both are set to keep the display and the saved value in step.
                    dgvRecibos.Item("ERNombre", e.RowIndex).Value = mregERIns.Nombre
                    dgvRecibos.Item("ER_Id", e.RowIndex).Value = mregERIns.ER_Id
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any committed cell change, a ticked Sel or Impr box included, marks the form as having
    ''' unsaved edits.
    ''' </summary>
    Private Sub dgvRecibos_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRecibos.CellValueChanged
        mFichaChange = True
    End Sub

    ''' <summary>
    ''' Clicking the Sel or Impr header sets that flag on every loaded row and saves at once: the
    ''' left button ticks all, any other button clears all.
    ''' </summary>
    Private Sub dgvRecibos_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvRecibos.ColumnHeaderMouseClick
        Dim marcar As Boolean

        marcar = False       'Por defecto
        ' An open cell edit is ended first so its value is committed before the whole column is
        ' overwritten.
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        If dgvRecibos.Rows.Count = 0 Then Exit Sub 'Si no hay filas salir
        If e.Button = Windows.Forms.MouseButtons.Left Then
            marcar = True
        Else
            marcar = False
        End If

        Try
            Select Case dgvRecibos.Columns(e.ColumnIndex).Name
                Case "Sel"
                    ' Example: left-clicking the Sel header with 40 rows loaded sets Sel = True on
                    ' all 40 DataRows, and Update then sends one UPDATE per modified row.
                    For Each drRow As DataRow In dsBase.Tables("Recibos").Rows
                        drRow.Item("Sel") = marcar
                    Next
                    ' Update also writes any other pending edits in the table, which is why
                    ' mFichaChange is cleared after it.
                    daRecibos.Update(dsBase, "Recibos")
                    mFichaChange = False
                    dgvRecibos.Refresh()
                Case "Impr"
                    For Each drRow As DataRow In dsBase.Tables("Recibos").Rows
                        drRow.Item("Impr") = marcar
                    Next
                    daRecibos.Update(dsBase, "Recibos")
                    mFichaChange = False
                    dgvRecibos.Refresh()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each time a row becomes current, its client, receipt and bank fields are copied into the
    ''' detail boxes and into the global regRec.
    ''' </summary>
    Private Sub dgvRecibos_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRecibos.RowEnter
        'Datos de los labels
        '---------------------
        Try
            If dgvRecibos.RowCount = 0 Then Exit Sub 'Si no hay filas salir

            rCliNIF.Text = ValString(dgvRecibos("NIF", e.RowIndex).Value, 0, "")
            rCliNombre.Text = ValString(dgvRecibos("CliNombre", e.RowIndex).Value, 0, "")
            rCliDireccion.Text = ValString(dgvRecibos("Direccion", e.RowIndex).Value, 0, "")

            ' These assignments convert the cell values implicitly; a DBNull in any of them raises
            ' an exception, the Catch shows its message, and the boxes after that point keep their
            ' previous text.
            regRec.Rec_Id = dgvRecibos("Rec_Id", e.RowIndex).Value
            regRec.numero = dgvRecibos("Numero", e.RowIndex).Value
            regRec.NPlazo = dgvRecibos("NPlazo", e.RowIndex).Value
            regRec.TPlazo = dgvRecibos("TPlazo", e.RowIndex).Value
            regRec.Cl_Id = dgvRecibos("Cl_Id", e.RowIndex).Value
            regRec.Importe = dgvRecibos("Importe", e.RowIndex).Value
            regRec.fecha = dgvRecibos("Fecha", e.RowIndex).Value
            regRec.Vto = dgvRecibos("Vto", e.RowIndex).Value
            regRec.ER_Id = dgvRecibos("ER_Id", e.RowIndex).Value

            rNumero.Text = regRec.numero
            rNPlazo.Text = regRec.NPlazo
            rTPlazo.Text = regRec.TPlazo
            ' Lugar always shows the company town from regEmp, not a value from the row.
            rLugar.Text = regEmp.Poblacion
            rImporte.Text = regRec.Importe
            rFecha.Text = regRec.fecha
            rVto.Text = regRec.Vto

            rBanco.Text = ValString(dgvRecibos("Banco", e.RowIndex).Value, 0, "")
            rBIC.Text = ValString(dgvRecibos("BIC", e.RowIndex).Value, 0, "")
            rIBAN.Text = ValString(dgvRecibos("IBAN", e.RowIndex).Value, 0, "")

            lblEstRec.Text = dgvRecibos("ERNombre", e.RowIndex).Value
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub dgvRecibos_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRecibos.RowLeave
    End Sub

    Private Sub dgvRecibos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRecibos.SelectionChanged

    End Sub

    ''' <summary>
    ''' Draws the ruling of the receipt panel in pixels: full-width lines at y 40 and 80, dividers
    ''' at x 240 and 480 inside the top band and at x 340 inside the second band, and a line at y
    ''' 170 from x 0 to 300 meeting a vertical at x 300 that runs to the bottom. Only the full-width
    ''' and bottom-reaching lines follow the panel's size.
    ''' </summary>
    Private Sub pnlRecibo_Paint(sender As Object, e As PaintEventArgs) Handles pnlRecibo.Paint
        e.Graphics.DrawLine(Pens.Black, 0, 40, pnlRecibo.Width, 40)
        e.Graphics.DrawLine(Pens.Black, 0, 80, pnlRecibo.Width, 80)
        e.Graphics.DrawLine(Pens.Black, 240, 0, 240, 40)
        e.Graphics.DrawLine(Pens.Black, 480, 0, 480, 40)
        e.Graphics.DrawLine(Pens.Black, 340, 40, 340, 80)
        e.Graphics.DrawLine(Pens.Black, 0, 170, 300, 170)
        e.Graphics.DrawLine(Pens.Black, 300, 170, 300, pnlRecibo.Height)
    End Sub

    ''' <summary>
    ''' Reloads the grid: saves pending edits, builds one FROM/WHERE tail from the ticked filters,
    ''' runs a SUM query on it for the total label, then refills "Recibos" with the row query and
    ''' prepares strQryImpr for printing.
    ''' </summary>
    Private Sub btnMostrar_Click(sender As Object, e As EventArgs) Handles btnMostrar.Click
        Dim cmdSeleccion As OleDb.OleDbCommand
        Dim mImporte As Double
        Dim mFiltro As Boolean
        Dim strFrom As String

        mFiltro = False       'Por defecto
        ' Pending edits, the current row's too, are saved first because the loaded rows are
        ' discarded further down.
        If dgvRecibos.IsCurrentCellInEditMode Then dgvRecibos.EndEdit()
        If Not IsNothing(dgvRecibos.CurrentCell) Then dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentCell.RowIndex).EndEdit()
        If mFichaChange Then
            daRecibos.Update(dsBase, "Recibos")
            mFichaChange = False
        End If

        Try
            ' strFrom is reused by the total query, the grid query and the print query, so all
            ' three see the same filters.
            strFrom = " FROM EstRec INNER JOIN"
            strFrom += " (Recibos INNER JOIN Clientes"
            strFrom += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
            strFrom += " ON Recibos.ER_Id = EstRec.ER_Id"

            ' mFiltro records whether a condition has already been written, so the next one is
            ' preceded by AND. For example, Cliente with Cl_Id 5 plus Estado with ER_Id 2 gives "
            ' WHERE (Recibos.Cl_Id = 5) AND (Recibos.ER_Id =2)".
            If chkFactura.Checked Or chkCliente.Checked Or chkFechaEmision.Checked Or chkFechaVto.Checked Or chkEstado.Checked Or chkSelec.Checked Or chkImpresos.Checked Then
                strFrom += " WHERE"
                If chkFactura.Checked Then
                    ' The invoice, client and state ids come from the last pick in the matching
                    ' list, held in mregFra, mregCli and mregER, not from the text boxes.
                    strFrom += " (Recibos.Fra_Id = " & mregFra.Fra_Id & ")"
                    mFiltro = True
                End If
                If chkCliente.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.Cl_Id = " & mregCli.Cl_Id & ")"
                    mFiltro = True
                End If
                If chkFechaEmision.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.Fecha BETWEEN "
                    ' Both date filters use the same FechaInicio and FechaFinal wrapped in # as
                    ' date literals; BETWEEN includes both ends of the range.
                    strFrom = strFrom & "#" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    mFiltro = True
                End If
                If chkFechaVto.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.Vto BETWEEN "
                    strFrom = strFrom & "#" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    mFiltro = True
                End If
                If chkEstado.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.ER_Id =" & mregER.ER_Id & ")"
                    mFiltro = True
                End If

                If chkSelec.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.Sel = True)"
                    mFiltro = True
                End If

                If chkImpresos.Checked Then
                    If mFiltro Then strFrom += " AND"
                    strFrom += " (Recibos.Impr = True)"
                    mFiltro = True
                End If
            End If

            ' Example: with only chkSelec ticked the total query reads SELECT sum(Recibos.Importe)
            ' as Total FROM ... WHERE (Recibos.Sel = True).
            strQry = "SELECT sum(Recibos.Importe) as Total" & strFrom
            cmdSeleccion = New OleDb.OleDbCommand(strQry, ConexionConBD)
            ' ExecuteScalar needs an open connection; it is opened here and closed after the Try,
            ' even when a step failed, because the Catch does not leave the method.
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If

            mImporte = ValCDbl(cmdSeleccion.ExecuteScalar)
            cmdSeleccion.Dispose()
            lblImporte.Text = Format(mImporte, "#,##0.00")

            ' Rows.Clear removes the DataRows outright instead of marking them Deleted, so nothing
            ' is deleted in the database.
            dsBase.Tables("Recibos").Rows.Clear()

            strQry = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,"
            strQry += "Clientes.Cl_Id,Clientes.Nombre AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,"
            strQry += "Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,"
            strQry += "Clientes.NIF,Clientes.BIC,Clientes.IBAN,"
            strQry += "Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,"
            strQry += "Recibos.Fra_Id"
            strQry = strQry & strFrom & " ORDER BY Recibos.Vto"
            ' When chkSelec already adds Sel = True the print query equals the grid query;
            ' otherwise the condition is appended with AND, or as a new WHERE when no other filter
            ' was written. Example: with only chkCliente ticked, strFrom gains " AND (Recibos.Sel
            ' = True)" after the client condition.
            If chkSelec.Checked Then
                strQryImpr = strQry
            Else
                If mFiltro Then
                    strFrom += " AND (Recibos.Sel = True)"
                Else
                    strFrom += " WHERE (Recibos.Sel = True)"
                End If

                strQryImpr = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,"
                strQryImpr += "Clientes.Cl_Id,Clientes.Nombre AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,"
                strQryImpr += "Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,"
                strQryImpr += "Clientes.NIF,Clientes.BIC,Clientes.IBAN,"
                strQryImpr += "Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,"
                strQryImpr += "Recibos.Fra_Id"
                strQryImpr = strQryImpr & strFrom & " ORDER BY Recibos.Vto"
            End If

            ' Only the SELECT text changes; the update, insert and delete commands set up in Load
            ' stay on the adapter.
            daRecibos.SelectCommand.CommandText = strQry
            daRecibos.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' FillSchema runs again on the existing table before Fill loads the filtered rows into
            ' it.
            daRecibos.FillSchema(dsBase, SchemaType.Source)
            daRecibos.Fill(dsBase, "Recibos")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If

    End Sub

    ''' <summary>
    ''' F3 opens the invoice list as a modal dialog; a pick comes back through the global SelectItem
    ''' and regFra.
    ''' </summary>
    Private Sub txtFactura_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFactura.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()

            If SelectItem Then
                mregFra = regFra
                txtFactura.Text = mregFra.numero
                ' SelectItem is reset after reading, so a later dialog closed without a pick is
                ' not taken as one.
                SelectItem = False
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any character typed into the box opens the same list, and Handled = True keeps the character
    ''' out of the box, so the invoice can only be set by picking it. F3 raises no KeyPress, so it
    ''' does not open the list twice.
    ''' </summary>
    Private Sub txtFactura_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFactura.KeyPress
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()

        If SelectItem Then
            mregFra = regFra
            txtFactura.Text = mregFra.numero
            SelectItem = False
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Backspace passes through; Enter normalises the text and stores the range start; any other
    ''' key is accepted only if it is a digit or /, so typing a letter is swallowed.
    ''' </summary>
    Private Sub txtFechaIni_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaIni.KeyPress
        Dim Key As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            With txtFechaIni
                .SelectionLength = 0
                ' The box receives what ValCDate returns with the flag "e" and FechaInicio what it
                ' returns with "i", with today's date passed as the third argument in both calls.
                .Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
                FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
            End With
            e.Handled = True
        Else
            Key = "1234567890/"
            If Key.IndexOf(e.KeyChar) = -1 Then e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box applies the same conversion as Enter, so the range start is updated even
    ''' without pressing Enter.
    ''' </summary>
    Private Sub txtFechaIni_LostFocus(sender As Object, e As EventArgs) Handles txtFechaIni.LostFocus
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
    End Sub

    ''' <summary>
    ''' Same key rules as txtFechaIni, storing the range end in FechaFinal.
    ''' </summary>
    Private Sub txtFechaFin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaFin.KeyPress
        Dim Key As String

        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            With txtFechaFin
                .SelectionLength = 0
                .Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
                FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
            End With
            e.Handled = True
        Else
            Key = "1234567890/"
            If Key.IndexOf(e.KeyChar) = -1 Then e.Handled = True
        End If
    End Sub

    Private Sub txtFechaFin_LostFocus(sender As Object, e As EventArgs) Handles txtFechaFin.LostFocus
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
    End Sub

    ''' <summary>
    ''' Date used by CellMouseUp to stamp due dates; only the box text is normalised, and no field
    ''' stores it.
    ''' </summary>
    Private Sub txtInsFechaVto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtInsFechaVto.KeyPress
        Dim Key As String

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtInsFechaVto.SelectionLength = 0
            txtInsFechaVto.Text = ValCDate(txtInsFechaVto.Text, "e", Now.Date)
        End If

        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If

        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            With txtInsFechaVto
                .SelectionLength = 0
                .Text = ValCDate(txtInsFechaVto.Text, "e", Now.Date)
            End With
            e.Handled = True
        Else
            Key = "1234567890/"
            If Key.IndexOf(e.KeyChar) = -1 Then e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Leaving the box normalises its text the same way as Enter.
    ''' </summary>
    Private Sub txtInsFechaVto_LostFocus(sender As Object, e As EventArgs) Handles txtInsFechaVto.LostFocus
        txtInsFechaVto.SelectionLength = 0
        txtInsFechaVto.Text = ValCDate(txtInsFechaVto.Text, "e", Now.Date)
    End Sub

    ''' <summary>
    ''' Button alternative to F3 for picking the invoice filter.
    ''' </summary>
    Private Sub btnListFacturas_Click(sender As Object, e As EventArgs) Handles btnListFacturas.Click
        frmFraListados.Listado = "Facturas"
        frmFraListados.ShowDialog()

        If SelectItem Then
            mregFra = regFra
            txtFactura.Text = mregFra.numero
            SelectItem = False
        End If

    End Sub

    ''' <summary>
    ''' The client card form serves as the picker here; its choice is read from the same SelectItem
    ''' and regCli globals as the list dialog.
    ''' </summary>
    Private Sub btnListClientes_Click(sender As Object, e As EventArgs) Handles btnListClientes.Click

        frmFraFichaClientes.Tag = "Salir"
        frmFraFichaClientes.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
    End Sub

    ''' <summary>
    ''' Picks the state used by the Estado filter.
    ''' </summary>
    Private Sub btnListEstado_Click(sender As Object, e As EventArgs) Handles btnListEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregER = regER
            txtEstado.Text = mregER.Nombre
        End If
    End Sub

    ''' <summary>
    ''' Picks the state that CellMouseUp stamps on clicked rows, kept apart from mregER so filtering
    ''' and stamping can use different states.
    ''' </summary>
    Private Sub btnListInsEstado_Click(sender As Object, e As EventArgs) Handles btnListInsEstado.Click
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregERIns = regER
            txtInsEstado.Text = mregERIns.Nombre
        End If
    End Sub

    Private Sub mnuSalirSalir_Click(sender As Object, e As EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Text, so renaming an item's caption changes which branch
    ''' runs.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        Select Case e.ClickedItem.Text
            Case "Eliminar"
                ReciboEliminar()

            Case "Listado de Clientes"
                frmFraFichaClientes.Tag = "Salir"
                frmFraFichaClientes.ShowDialog()

                If SelectItem Then
                    ' The picked client only fills the detail boxes; no grid row or database
                    ' record is changed.
                    mregInsCli = regCli

                    rCliNIF.Text = mregInsCli.NIF
                    rCliNombre.Text = mregInsCli.Nombre
                    rCliDireccion.Text = mregInsCli.Direccion
                    rBanco.Text = mregInsCli.Banco
                    rBIC.Text = mregInsCli.BIC
                    rIBAN.Text = mregInsCli.IBAN

                    SelectItem = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Prints from strQry, the query last loaded into the grid, so the listing matches the current
    ''' filters; before any Mostrar click it is still the query from Load.
    ''' </summary>
    Private Sub mnuImpListado_Click(sender As Object, e As EventArgs) Handles mnuImpListado.Click
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "ListRecibos"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuImpRemesa_Click(sender As Object, e As EventArgs) Handles mnuImpRemesa.Click
        ' Same query as the listing, printed as the document named by PrintDoc.
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "Remesa"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuImpRemesaCta_Click(sender As Object, e As EventArgs) Handles mnuImpRemesaCta.Click
        frmFraImpresos.QryDs = strQry
        frmFraImpresos.PrintDoc = "RemesaCta"
        frmFraImpresos.Show()
    End Sub

    ''' <summary>
    ''' Prints the current row alone by building a query on its Rec_Id; without a current cell
    ''' nothing happens.
    ''' </summary>
    Private Sub mnuImpRecibo_Click(sender As Object, e As EventArgs) Handles mnuImpRecibo.Click
        Dim strQuery As String
        Dim mRec_Id As String

        If IsNothing(dgvRecibos.CurrentCell) Then Exit Sub
        'Averiguamos el codigo del registro en el que estamos situados
        mRec_Id = dgvRecibos.Item("Rec_Id", dgvRecibos.CurrentCell.RowIndex).Value.ToString

        strQuery = "SELECT Recibos.Sel,Recibos.Impr,Recibos.Rec_Id,Recibos.Numero,Recibos.NPlazo,Recibos.TPlazo,"
        strQuery += "Clientes.Cl_Id,Clientes.Nombre AS CliNombre,Recibos.Importe,Recibos.Fecha,Recibos.Vto,"
        strQuery += "Recibos.ER_Id,EstRec.Nombre AS ERNombre,Clientes.Banco,"
        strQuery += "Clientes.NIF,Clientes.BIC,Clientes.IBAN,"
        strQuery += "Clientes.Direccion,Clientes.CodPostal,Clientes.Poblacion,Clientes.Provincia,"
        strQuery += "Recibos.Fra_Id"
        strQuery += " FROM EstRec INNER JOIN"
        strQuery += "(Recibos INNER JOIN Clientes"
        strQuery += " ON Recibos.Cl_Id = Clientes.Cl_Id)"
        strQuery += " ON Recibos.ER_Id = EstRec.ER_Id"
        strQuery += " WHERE Rec_Id = " & mRec_Id

        frmFraImpresos.QryDs = strQuery
        frmFraImpresos.PrintDoc = "Recibos"
        frmFraImpresos.Show()

    End Sub

    ''' <summary>
    ''' Prints the receipts with Sel ticked through strQryImpr, after saving edits so a box just
    ''' ticked is in the database before the print form queries it.
    ''' </summary>
    Private Sub mnuImpSel_Click(sender As Object, e As EventArgs) Handles mnuImpSel.Click
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        If mFichaChange Then
            dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentCell.RowIndex).EndEdit()
            daRecibos.Update(dsBase, "Recibos")
            mFichaChange = False
        End If

        ' DoEvents lets pending window messages, such as the grid repaint after the save, run
        ' before the print form opens.
        Application.DoEvents()

        frmFraImpresos.QryDs = strQryImpr
        frmFraImpresos.PrintDoc = "Recibos"
        frmFraImpresos.Show()
        ' Show does not wait for the print form to close, so the grid is reloaded right after it
        ' opens.
        btnMostrar_Click(Nothing, Nothing)

    End Sub

    Private Sub mnuEliminarRecibo_Click(sender As Object, e As EventArgs) Handles mnuEliminarRecibo.Click
        ReciboEliminar()
    End Sub

    ''' <summary>
    ''' Deletes every loaded row with Sel ticked, after saving edits and asking for confirmation.
    ''' </summary>
    Private Sub mnuEliminarSel_Click(sender As Object, e As EventArgs) Handles mnuEliminarSel.Click
        If dgvRecibos.IsCurrentCellInEditMode Then
            dgvRecibos.EndEdit()
        End If

        If mFichaChange Then
            dsBase.Tables("Recibos").Rows(dgvRecibos.CurrentCell.RowIndex).EndEdit()
            daRecibos.Update(dsBase, "Recibos")
            mFichaChange = False
        End If

        If MsgBox("¿Desea Eliminar los Recibos Seleccionados?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        Application.DoEvents()

        Try
            If dgvRecibos.Rows.Count > 0 Then
                ' Only rows loaded by the last Mostrar are checked, so ticked receipts outside the
                ' current filter are kept.
                For Each drRow As DataRow In dsBase.Tables("Recibos").Rows
                    ' Delete only marks each row; the single Update afterwards sends one DELETE
                    ' per marked row through cmdDelete.
                    If drRow.Item("Sel") = True Then drRow.Delete()
                Next
                daRecibos.Update(dsBase, "Recibos")
                mFichaChange = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            ' After a failure the grid is reloaded from the database so it shows what is stored.
            btnMostrar_Click(Nothing, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The current row's DataRow is deleted, and the DELETE is sent at once with no
    ''' confirmation. Update also writes any other pending edits, even when there is no current row.
    ''' </summary>
    Private Sub ReciboEliminar()
        If Not IsNothing(dgvRecibos.CurrentRow) Then
            ' The grid row's DataBoundItem is its DataRowView, so deleting it marks the underlying
            ' DataRow for the DELETE command.
            CType(dgvRecibos.CurrentRow.DataBoundItem, DataRowView).Delete()
        End If

        daRecibos.Update(dsBase, "Recibos")
        mFichaChange = False

    End Sub

    ''' <summary>
    ''' F3 opens the client list for the Cliente filter; the pick fills mregCli and the box shows
    ''' the client name.
    ''' </summary>
    Private Sub txtCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.F3 Then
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
    ''' As with the invoice box, any typed character opens the client list and is discarded.
    ''' </summary>
    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' F3 picks the state for the Estado filter.
    ''' </summary>
    Private Sub txtEstado_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()

            If SelectItem Then
                SelectItem = False
                mregER = regER
                txtEstado.Text = mregER.Nombre
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any typed character opens the state list and is discarded.
    ''' </summary>
    Private Sub txtEstado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregER = regER
            txtEstado.Text = mregER.Nombre
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same state picker, filling mregERIns for stamping rows.
    ''' </summary>
    Private Sub txtInsEstado_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInsEstado.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "EstRec"
            frmFraListados.ShowDialog()

            If SelectItem Then
                SelectItem = False
                mregERIns = regER
                txtInsEstado.Text = mregERIns.Nombre
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any typed character opens the state list for stamping and is discarded.
    ''' </summary>
    Private Sub txtInsEstado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtInsEstado.KeyPress
        frmFraListados.Listado = "EstRec"
        frmFraListados.ShowDialog()

        If SelectItem Then
            SelectItem = False
            mregERIns = regER
            txtInsEstado.Text = mregERIns.Nombre
        End If

        e.Handled = True
    End Sub

End Class
