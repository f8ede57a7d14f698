''' <summary>
''' Lists delivery notes from the Albaranes table, filtered by customer, number range, date range,
''' stored Sel flag and invoice state, and invoices them through FacturarAlbaran, showing each
''' resulting invoice in a second, unbound grid. Mostrar builds one WHERE clause that feeds both a
''' total query and the row query, and it replaces the adapter's select text, which later refills
''' reuse. Sel is the only column written back, through a positional UPDATE. mFichaChange records
''' unsaved grid edits, which are saved before any reload, bulk change or close. The customer, note,
''' date and invoice pickers all open the shared frmFraListados dialog, then read the global
''' SelectItem flag and the record it sets.
''' </summary>
Public Class frmFraFacturarAlbaranes
    ''' <summary>
    ''' Holds the Albaranes table bound to dgvAlbaranes. Once invoicing has run, it also holds a
    ''' Facturas table that is refilled for each invoice read back.
    ''' </summary>
    Dim dsBase As DataSet

    ''' <summary>
    ''' Its select text starts as the placeholder query from Load and is replaced by Mostrar;
    ''' invoicing refills through whichever text was set last.
    ''' </summary>
    Dim daAlbaranes As OleDb.OleDbDataAdapter
    Dim daFacturas As OleDb.OleDbDataAdapter
    Dim cmdUpdate As OleDb.OleDbCommand
    Dim cmdInsert As OleDb.OleDbCommand
    Dim cmdDelete As OleDb.OleDbCommand
    Dim mAntReg As Long
    ''' <summary>
    ''' Set by any grid cell edit; pending Sel changes are written by Update before Mostrar reloads
    ''' and before closing, and the flag is reset after each bulk write.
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
    ''' FechaInicio and FechaFinal hold the dates as returned by ValCDate with "i"; these, not the
    ''' text boxes, go into the SQL date filter.
    ''' </summary>
    Dim FechaInicio As String
    Dim FechaFinal As String
    Dim strQry As String

    '*********************************************
    Private Sub frmFraFacturarAlbaranes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sel ticks not yet written are saved here, so closing through the menu or the window
        ' keeps them.
        If mFichaChange = True Then
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If
        Me.Dispose()
    End Sub 'frmFraFacturarAlbaranes_FormClosing
    '*********************************************
    Private Sub frmFraFacturarAlbaranes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized

        Me.cmbTipoFecha.Items.Add("Fecha del Albaran")
        Me.cmbTipoFecha.Items.Add("Fecha Introducida")
        Me.cmbTipoFecha.Items.Add("Fecha Ultima Factura")
        ' The selected index, 0 to 2, is passed straight to FacturarAlbaran as the date choice, so
        ' the item order must stay as added.
        Me.cmbTipoFecha.SelectedIndex = 0

        strQry = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum,Albaranes.Cl_Id,Albaranes.FP_Id"
        strQry += " FROM Albaranes INNER JOIN Clientes"
        strQry += " ON Albaranes.Cl_Id = Clientes.Cl_Id"
        ' Filtering on Alb_Id = 0 gives the table its schema and the grid its columns before any
        ' filter is chosen; Mostrar swaps in the real WHERE clause.
        strQry += " WHERE Albaranes.Alb_Id = 0"
        strQry += " ORDER BY Albaranes.Numero"

        daAlbaranes = New OleDb.OleDbDataAdapter(strQry, ConexionConBD)

        cmdUpdate = New OleDb.OleDbCommand
        With cmdUpdate
            .Connection = ConexionConBD
            ' OleDb placeholders are positional, so the parameters must be added in the order Sel,
            ' then Alb_Id; each takes its value from the source column of the same name in the
            ' changed row.
            .CommandText = "UPDATE Albaranes SET Sel = ? WHERE Alb_Id = ?"
            .Parameters.Add("Sel", OleDb.OleDbType.Boolean, 0, "Sel")
            .Parameters.Add("Alb_Id", OleDb.OleDbType.Integer, 0, "Alb_Id")
        End With

        ' Only an UpdateCommand is set, so Update can write modified rows but has no command for
        ' added or deleted ones; the grid forbids adding and deleting rows.
        daAlbaranes.UpdateCommand = cmdUpdate

        dsBase = New DataSet
        ' AddWithKey together with FillSchema brings in the table's key and column types before
        ' the first Fill.
        daAlbaranes.MissingSchemaAction = MissingSchemaAction.AddWithKey
        daAlbaranes.FillSchema(dsBase, SchemaType.Source)
        daAlbaranes.Fill(dsBase, "Albaranes")
        dgvAlbaranes.DataSource = dsBase
        dgvAlbaranes.DataMember = dsBase.Tables("Albaranes").TableName

        dgvAlbaranes.RowHeadersVisible = False

        dgvAlbaranes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvAlbaranes.MultiSelect = False
        dgvAlbaranes.ReadOnly = False
        dgvAlbaranes.AllowUserToAddRows = False
        dgvAlbaranes.AllowUserToDeleteRows = False
        dgvAlbaranes.AllowUserToResizeColumns = False
        dgvAlbaranes.AllowUserToResizeRows = False

        Dim Columna As DataGridViewColumn
        ' Every column starts hidden and read-only, and only Sel is then made editable. Alb_Id,
        ' Cl_Id and FP_Id stay hidden because the update and the invoicing loop still read them.
        For Each Columna In dgvAlbaranes.Columns
            Columna.Visible = False
            Columna.ReadOnly = True
        Next

        dgvAlbaranes.Columns("Sel").ReadOnly = False
        dgvAlbaranes.Columns("Sel").Visible = True
        dgvAlbaranes.Columns("Sel").Width = 50
        dgvAlbaranes.Columns("Numero").Visible = True
        dgvAlbaranes.Columns("Numero").HeaderText = "Albaran Nº"
        dgvAlbaranes.Columns("Fecha").Visible = True
        dgvAlbaranes.Columns("Fecha").Width = 75
        dgvAlbaranes.Columns("Nombre").Visible = True
        dgvAlbaranes.Columns("Nombre").Width = 200
        dgvAlbaranes.Columns("Nombre").HeaderText = "Cliente"
        dgvAlbaranes.Columns("Importe").Visible = True
        dgvAlbaranes.Columns("FraNum").Visible = True
        dgvAlbaranes.Columns("FraNum").HeaderText = "Factura Nº"

        dgvAlbaranes.Columns("Numero").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvAlbaranes.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvAlbaranes.Columns("FraNum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Dim ColumnaOrd As DataGridViewColumn
        ' No column can be sorted, so the grid shows rows in the same Numero order in which the
        ' invoicing loop walks the table.
        For Each ColumnaOrd In dgvAlbaranes.Columns
            ColumnaOrd.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        If dgvAlbaranes.RowCount > 0 Then
            dgvAlbaranes.FirstDisplayedScrollingRowIndex = 0
            dgvAlbaranes.CurrentCell = dgvAlbaranes("Numero", 0)
        End If


        dgvFacturas.RowHeadersVisible = False

        dgvFacturas.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvFacturas.ReadOnly = True
        dgvFacturas.AllowUserToAddRows = False
        dgvFacturas.AllowUserToDeleteRows = False
        dgvFacturas.AllowUserToResizeColumns = False
        dgvFacturas.AllowUserToResizeRows = False

        ' dgvFacturas is unbound: its columns are created here, and rows are added only by the
        ' invoicing button.
        dgvFacturas.Columns.Add("Fra_Id", "Fra_Id")
        dgvFacturas.Columns.Add("Numero", "Factura Nº")
        dgvFacturas.Columns.Add("Fecha", "Fecha")
        dgvFacturas.Columns.Add("Cliente", "Cliente")
        dgvFacturas.Columns.Add("Importe", "Importe")

        dgvFacturas.Columns("Fra_Id").Visible = False
        dgvFacturas.Columns("Fecha").Width = 75
        dgvFacturas.Columns("Fecha").ValueType = GetType(Date)
        dgvFacturas.Columns("Cliente").Width = 200
        dgvFacturas.Columns("Importe").Width = 100
        dgvFacturas.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvFacturas.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"

        Dim ColumnaFra As DataGridViewColumn
        For Each ColumnaFra In dgvFacturas.Columns
            ColumnaFra.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        If dgvFacturas.RowCount > 0 Then
            dgvFacturas.FirstDisplayedScrollingRowIndex = 0
            dgvFacturas.CurrentCell = dgvFacturas("Numero", 0)
        End If

        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")

        ' The defaults cover the whole current year, written day/month/year. They reach the SQL
        ' filter unchanged until a date box runs ValCDate on Enter or on losing focus.
        FechaInicio = "01/01/" & Now.Year.ToString
        FechaFinal = "31/12/" & Now.Year.ToString
        txtFechaIni.Text = FechaInicio
        txtFechaFin.Text = FechaFinal

        ' The default number range is 1 to 9999, applied only when chkNumAlbaranes is ticked.
        txtNumAlbIni.Text = "1"
        txtNumAlbFin.Text = "9999"

        mFichaChange = False

    End Sub 'frmFraFacturarAlbaranes_Load
    '*********************************************
    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click
        ' The list dialog reports a pick through the global SelectItem and regCli. The flag is
        ' cleared at once so that a later cancelled dialog is not read as a pick. mregCli keeps
        ' the customer for the Cl_Id filter in Mostrar.
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
    End Sub 'btnListClientes_Click
    '*********************************************
    Private Sub txtNumAlbIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumAlbIni.KeyDown
        ' F3 opens the note list; the chosen note's number fills the box, and the key is consumed.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumAlbIni.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub 'txtNumAlbIni_KeyDown
    '*********************************************
    Private Sub txtNumAlbIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumAlbIni.KeyPress
        ' Only backspace and digits get through; every other key, Enter included, is dropped.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf "1234567890".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtNumAlbIni_KeyPress
    '*********************************************
    Private Sub txtNumAlbFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumAlbFin.KeyDown
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtNumAlbFin.Text = mregAlb.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub 'txtNumAlbFin_KeyDown
    '*********************************************
    Private Sub txtNumAlbFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumAlbFin.KeyPress
        ' Same digit-only filter as the starting note number.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf "1234567890".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtNumAlbFin_KeyPress
    '*********************************************
    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown
        ' F3 fills the box from the picked note's date; FechaInicio changes only when the box then
        ' gets Enter or loses focus.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtFechaIni.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub 'txtFechaIni_KeyDown
    '*********************************************
    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress
        ' Enter rewrites the text in the "e" form and stores the "i" form in FechaInicio. The
        ' slash is allowed so that full dates can be typed.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaIni.SelectionLength = 0
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
            e.Handled = True
        ElseIf "1234567890/".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtFechaIni_KeyPress
    '*********************************************
    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus
        ' Running the same conversion on leaving the box lets a typed date reach the filter even
        ' without Enter.
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
    End Sub 'txtFechaIni_LostFocus
    '*********************************************
    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown
        ' F3 fills the end date from a picked note; FechaFinal follows on Enter or on losing
        ' focus.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Albaranes"
            frmFraListados.ShowDialog()
            If SelectItem Then
                mregAlb = regAlb
                txtFechaFin.Text = mregAlb.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub 'txtFechaFin_KeyDown
    '*********************************************
    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress
        ' Mirrors the start date: Enter updates both the text and FechaFinal, and only digits,
        ' slash and backspace are accepted.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
            e.Handled = True
        ElseIf "1234567890/".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtFechaFin_KeyPress
    '*********************************************
    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus
        ' Leaving the box keeps FechaFinal in step with the text, so the end-date filter reads a
        ' converted value.
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
    End Sub 'txtFechaFin_LostFocus
    '*********************************************
    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        ' Closing raises FormClosing, which saves any pending Sel changes.
        Me.Close()
    End Sub 'mnuSalirSalir_Click
    '*********************************************
    Private Sub btnFacturarAlbaranes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFacturarAlbaranes.Click
        Dim Fila As DataRow
        Dim FilaGrid As DataGridViewRow
        Dim i As Integer = 0
        Dim NumFra As Long
        Dim Pendiente As Boolean = False
        Dim anClId As Long = 0
        Dim anFPId As Long = 0

        ' With the box unticked, NumFra is 0 and each invoice takes an automatic number. With it
        ' ticked, the typed digits, read through ValCDbl, give the first number.
        If Me.chkNumFactura.Checked = True Then
            NumFra = ValCDbl(Me.txtNumFactura.Text)
        Else
            NumFra = 0
        End If

        ' The date is normalized once here and passed to every FacturarAlbaran call in this run.
        Me.txtFechaFra.Text = ValCDate(Me.txtFechaFra.Text, "e", Now.Date)

        ' Only invoices made in this run are listed.
        dgvFacturas.Rows.Clear()

        ' Every row now in the grid not yet invoiced is marked for invoicing, whatever its checkbox
        ' showed, so the filter from Mostrar decides which notes get invoiced. An invoiced note would
        ' hand its own invoice number back through NumFra and move the next notes onto it.
        For Each Fila In dsBase.Tables("Albaranes").Rows
            Fila("Sel") = (ValCDbl(Fila("FraNum")) = 0)
        Next

        'Hacer hasta que haya albaranes por facturar
        Do
            'Pendiente=albaranes seleccionados de otro cliente, porque los seleccionados ya se han facturado
            Pendiente = False
            'Guarda en anClId, el cliente de los seleccionados, para no facturar Albaranes de otro cliente
            anClId = 0
            For Each Fila In dsBase.Tables("Albaranes").Rows
                If Fila("Sel") = True Then
                    Dim anNumAlb As Long = Fila("Numero")
                    Dim anClIdFila As Long = Fila("Cl_Id")
                    Dim anFPIdFila As Long = Fila("FP_Id")
                    ' The first selected row met in a pass fixes the customer for that pass; rows
                    ' of other customers keep Sel True and drive the next pass.
                    If anClId = 0 Then anClId = anClIdFila
                    ' Without grouping, the customer test is bypassed and every selected row is
                    ' invoiced as it is met.
                    If (anClIdFila = anClId And Me.chkAgruparClientes.Checked) Or Me.chkAgruparClientes.Checked = False Then
                        'Facturar Albaranes
                        modSyroRex.FacturarAlbaran(anNumAlb, NumFra, Me.cmbTipoFecha.SelectedIndex, Me.txtFechaFra.Text, False, Me.chkInsCampañas.Checked, True, True)
                        ' Clearing Sel marks the row done, so no later pass bills it again.
                        ' Pendiente makes the loop run one more pass to look for leftover rows.
                        Fila("Sel") = False
                        Pendiente = True
                        anClId = anClIdFila
                        anFPId = anFPIdFila
                        ' FacturarAlbaran hands back in NumFra the invoice the note went on. It is
                        ' 0 only when a note with no starting number was not invoiced.
                        If NumFra > 0 Then
                            Try
                                ' On the first invoice of a run dsBase has no Facturas table yet,
                                ' so Clear throws; the empty Catch lets the fill below create the
                                ' table.
                                dsBase.Tables("Facturas").Rows.Clear()
                            Catch ex As Exception

                            End Try
                            Dim anQry As String
                            'Mostrar Datos del cliente
                            anQry = "SELECT Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Nombre,Facturas.Importe"
                            anQry += " FROM Facturas INNER JOIN Clientes"
                            anQry += " ON Facturas.Cl_Id = Clientes.Cl_Id"
                            anQry += " WHERE Facturas.Numero = " & NumFra
                            anQry += " ORDER BY Facturas.Numero"

                            ' A new adapter per invoice reads the invoice header by number
                            ' together with the customer name; only the first returned row is
                            ' shown.
                            daFacturas = New OleDb.OleDbDataAdapter(anQry, ConexionConBD)
                            daFacturas.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            daFacturas.FillSchema(dsBase, SchemaType.Source)
                            daFacturas.Fill(dsBase, "Facturas")

                            If dsBase.Tables("Facturas").Rows.Count > 0 Then
                                ' The grid is searched for this number first, because with
                                ' grouping later notes go on the same invoice. For example, notes
                                ' 5 and 6 of one customer on invoice 100 add the row at note 5,
                                ' and note 6 overwrites its Importe with the new total.
                                i = -1
                                For Each FilaGrid In dgvFacturas.Rows
                                    If FilaGrid.Cells("Numero").Value = NumFra Then
                                        i = FilaGrid.Index
                                        Exit For
                                    End If
                                Next
                                If i = -1 Then
                                    dgvFacturas.Rows.Add()
                                    i = dgvFacturas.Rows.Count - 1
                                End If
                                dgvFacturas("Numero", i).Value = dsBase.Tables("Facturas").Rows(0)("Numero")
                                dgvFacturas("Fecha", i).Value = dsBase.Tables("Facturas").Rows(0)("Fecha")
                                dgvFacturas("Cliente", i).Value = dsBase.Tables("Facturas").Rows(0)("Nombre")
                                dgvFacturas("Importe", i).Value = dsBase.Tables("Facturas").Rows(0)("Importe")
                                dgvFacturas.Refresh()
                            End If
                        End If
                        ' Without grouping, each note gets its own number. From 100, three notes
                        ' get 100, 101 and 102, all in the first pass. With no starting number
                        ' NumFra goes back to 0, so each takes the next automatic number.
                        If Me.chkAgruparClientes.Checked = False Then NumFra = If(Me.chkNumFactura.Checked, NumFra + 1, 0)

                    End If
                End If
            Next

            ' Each pass uses one invoice number. With grouping and a start of 100 for customers A
            ' then B, A's notes go on 100 and B's on 101; with no start, each pass is numbered
            ' automatically. A third pass finds nothing selected and ends the loop.
            NumFra = If(Me.chkNumFactura.Checked, NumFra + 1, 0) 'Sacar el siguiente Numero de Factura

        Loop While Pendiente

        ' Writes the cleared Sel flags, then reloads through the last select text so the grid
        ' shows the FraNum values written by the invoicing.
        daAlbaranes.Update(dsBase, "Albaranes")
        mFichaChange = False
        dsBase.Tables("Albaranes").Rows.Clear()
        daAlbaranes.Fill(dsBase, "Albaranes")

    End Sub 'btnFacturarAlbaranes_Click
    '*********************************************
    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click
        Dim mAdd As Boolean = False
        Dim cmdCalcular As OleDb.OleDbCommand
        Dim mSql As String
        Dim RetImporte As Double

        ' Earlier invoice results are dropped whenever the list is reloaded.
        dgvFacturas.Rows.Clear()

        ' Pending ticks must be written first: the reload clears the table, and the Sel filter
        ' below reads Sel from the database.
        If mFichaChange = True Then
            daAlbaranes.Update(dsBase, "Albaranes")
            mFichaChange = False
        End If

        Try
            mSql = " FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id"
            ' mAdd puts AND before every condition after the first. With customer 12 and
            ' not-invoiced ticked, the clause is WHERE (Albaranes.Cl_Id = 12) AND
            ' (Albaranes.FraNum = 0 OR Albaranes.FraNum IS Null); with no box ticked there is no
            ' WHERE at all.
            If Me.chkCliente.Checked Or Me.chkNumAlbaranes.Checked Or Me.chkFechasAlbaranes.Checked Or Me.chkSelec.Checked Or Me.chkNoFacturados.Checked Then
                mSql += " WHERE"
                If Me.chkCliente.Checked Then
                    mSql += " (Albaranes.Cl_Id = " & mregCli.Cl_Id & ")"
                    mAdd = True
                End If
                If Me.chkNumAlbaranes.Checked Then
                    If mAdd Then mSql += " AND"
                    ' Val reads leading digits, so an empty box gives 0 as a bound.
                    mSql += " (Albaranes.Numero BETWEEN " & CLng(Val(Me.txtNumAlbIni.Text)) & " AND " & CLng(Val(Me.txtNumAlbFin.Text)) & ")"
                    mAdd = True
                End If
                If Me.chkFechasAlbaranes.Checked Then
                    If mAdd Then mSql += " AND"
                    ' The dates go between # marks exactly as held in FechaInicio and FechaFinal.
                    mSql += " (Albaranes.Fecha BETWEEN " & "#" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    mAdd = True
                End If
                If Me.chkSelec.Checked Then
                    If mAdd Then mSql += " AND"
                    mSql += " (Albaranes.Sel = True)"
                    mAdd = True
                End If
                If Me.chkNoFacturados.Checked Then
                    If mAdd Then mSql += " AND"
                    ' A null FraNum counts as not invoiced, as does 0.
                    mSql += " (Albaranes.FraNum = 0 OR Albaranes.FraNum IS Null)"
                    mAdd = True
                End If

            End If

            ' The same FROM and WHERE text feeds both the total and the row query, so the label's
            ' total matches the rows listed.
            strQry = "SELECT sum(Albaranes.Importe) as Total" & mSql

            cmdCalcular = New OleDb.OleDbCommand(strQry, ConexionConBD)
            ' ExecuteScalar needs an open connection. It is opened only if closed, and closed
            ' again after the Try, even after an error.
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
            RetImporte = ValCDbl(cmdCalcular.ExecuteScalar)
            cmdCalcular.Dispose()

            lblImporte.Text = Format(RetImporte, "#,##0.00")

            ' Rows are cleared before the refill so the new filter replaces the old rows instead
            ' of merging with them.
            dsBase.Tables("Albaranes").Rows.Clear()

            strQry = "SELECT Albaranes.Sel,Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum,Albaranes.Cl_Id,Albaranes.FP_Id"

            strQry += mSql
            strQry += " ORDER BY Albaranes.Numero"

            ' Changing the select text of the existing adapter keeps its UpdateCommand, and
            ' invoicing later refills with this same filter.
            daAlbaranes.SelectCommand.CommandText = strQry

            daAlbaranes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daAlbaranes.FillSchema(dsBase, SchemaType.Source)
            daAlbaranes.Fill(dsBase, "Albaranes")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

    End Sub 'btnMostrar_Click
    '*********************************************
    Private Sub dgvAlbaranes_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAlbaranes.CellValueChanged
        ' Any cell edit counts here; only Sel is editable, so in practice this tracks tick
        ' changes.
        mFichaChange = True
    End Sub 'dgvAlbaranes_CellValueChanged
    '*********************************************
    Private Sub dgvAlbaranes_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvAlbaranes.ColumnHeaderMouseClick
        Dim marcar As Boolean = False
        ' An open checkbox edit is committed first so it is not left pending over the bulk change
        ' below.
        If dgvAlbaranes.IsCurrentCellInEditMode Then dgvAlbaranes.EndEdit()
        If dgvAlbaranes.Rows.Count = 0 Then Exit Sub

        ' A left click on the Sel header ticks every loaded row, and any other button unticks them
        ' all; clicks on other headers do nothing.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            marcar = True
        Else
            marcar = False
        End If

        Try
            'Si hacen Click sobre la columna Sel
            If dgvAlbaranes.Columns(e.ColumnIndex).Name = "Sel" Then
                Dim Fila As DataRow
                For Each Fila In dsBase.Tables("Albaranes").Rows
                    Fila("Sel") = marcar
                Next
                ' The bulk change is written at once, so the pending flag is cleared.
                daAlbaranes.Update(dsBase, "Albaranes")
                mFichaChange = False
                dgvAlbaranes.Refresh()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub 'dgvAlbaranes_ColumnHeaderMouseClick
    '*********************************************
    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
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
    End Sub 'txtCliente_KeyDown
    '*********************************************
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        ' Any key typed opens the customer list and is swallowed, so the box can be filled only
        ' from a pick.
        frmFraListados.Listado = "Clientes"
        frmFraListados.ShowDialog()
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
        e.Handled = True
    End Sub 'txtCliente_KeyPress
    '*********************************************
    Private Sub txtFechaFra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFra.KeyPress
        ' Enter normalizes the invoice date; digits, slash and backspace are the only other keys
        ' let through.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf e.KeyChar = Convert.ToChar(Keys.Enter) Then
            Me.txtFechaFra.SelectionLength = 0
            Me.txtFechaFra.Text = ValCDate(Me.txtFechaFra.Text, "e", Now.Date)
            e.Handled = True
        ElseIf "1234567890/".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtFechaFra_KeyPress
    '*********************************************
    Private Sub txtFechaFra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFra.LostFocus
        ' Leaving the box normalizes the date as well, so the invoicing button always starts from
        ' a converted value.
        Me.txtFechaFra.SelectionLength = 0
        Me.txtFechaFra.Text = ValCDate(Me.txtFechaFra.Text, "e", Now.Date)
    End Sub 'txtFechaFra_LostFocus
    '*********************************************
    Private Sub txtNumFactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFactura.KeyDown
        ' F3 fills the starting invoice number from an invoice picked in the list.
        If e.KeyCode = Keys.F3 Then
            frmFraListados.Listado = "Facturas"
            frmFraListados.ShowDialog()
            If SelectItem Then
                Me.txtNumFactura.Text = regFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If
    End Sub 'txtNumFactura_KeyDown
    '*********************************************
    Private Sub txtNumFactura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFactura.KeyPress
        ' Digits only, so the number read through ValCDbl in the invoicing button is a whole
        ' number.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            ' permitir borra
        ElseIf "1234567890".IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub 'txtNumFactura_KeyPress
    '*********************************************
End Class
