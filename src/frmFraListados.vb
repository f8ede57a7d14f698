' Shows one table as a read-only pick list in a grid and lets the user choose a row from it. The
' caller sets Listado, and optionally QryDs and Estilo, before the form loads. Load then fills a
' DataSet through an OleDb adapter, binds the grid to the table's DefaultView, hides all but a few
' columns and puts the current cell on the first row. Enter, a double-click or the Aceptar button
' runs LeerDatos, which copies the current row into the record variable for that listing, sets
' SelectItem to True and closes the form. A right-click on a column header opens a search panel,
' and its text becomes a RowFilter on that same DefaultView, so both the grid and LeerDatos see
' only the matching rows.
Imports System.Data.OleDb

Public Class frmFraListados

    ''' <summary>
    ''' Key that picks both the branch in Load and the branch in LeerDatos. A value that matches no
    ''' case leaves the grid unbound, and LeerDatos then copies nothing.
    ''' </summary>
    Private mListado As String
    ''' <summary>
    ''' Visual Basic treats Nothing and "" as equal, so an unset value also gets the branch's
    ''' default query. Load writes that default back here, so after loading this holds the SQL that
    ''' actually ran. A custom query must still return every column name the branch shows and
    ''' LeerDatos reads, or the lookup by name fails.
    ''' </summary>
    Private mQryDs As String

    ''' <summary>
    ''' 0 gives a titled form 40 pixels wider than the grid. 2 also hides the toolbar and border and
    ''' makes the form as tall as the grid. Any other value keeps the toolbar, sets no title and
    ''' makes the form exactly as wide as the grid.
    ''' </summary>
    Private mEstilo As Integer
    ''' <summary>
    ''' Rebuilt on every load. Tables(0) is its only table, and that table's DefaultView is both the
    ''' grid's data source and the target of the search filter.
    ''' </summary>
    Private dsListado As DataSet
    Private daListado As OleDbDataAdapter

    ''' <summary>
    ''' Index into dgvListados.Columns, set by a right-click on a header. It is read only when the
    ''' search text is confirmed with Enter.
    ''' </summary>
    Private mColumFiltro As Integer

    ''' <summary>
    ''' Read only during Load and LeerDatos, so it has to be set before the form is shown. A change
    ''' made afterwards does not rebind the grid.
    ''' </summary>
    Public Property Listado() As String
        Get
            Return mListado
        End Get
        Set(ByVal value As String)
            mListado = value
        End Set
    End Property
    Public Property QryDs() As String
        Get
            Return mQryDs
        End Get
        Set(ByVal value As String)
            mQryDs = value
        End Set
    End Property
    Public Property Estilo() As Integer
        Get
            Return mEstilo
        End Get
        Set(ByVal value As Integer)
            mEstilo = value
        End Set
    End Property


    ''' <summary>
    ''' Disposing as the form closes means the same instance cannot be shown again. Callers get the
    ''' outcome from SelectItem and the record variables that LeerDatos fills.
    ''' </summary>
    Private Sub frmFraListados_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

    Private Sub frmFraListados_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Escape first dismisses an open search panel, and only closes the form when no panel is
        ' shown.
        If e.KeyCode = Keys.Escape Then
            If pnlFind.Visible = True Then
                pnlFind.Hide()
            Else
                Me.Close()
            End If
        End If


        'Selecciona el Registro y salir
        If e.KeyCode = Keys.Enter And pnlFind.Visible = False Then
            ' The Enter check only passes while the search panel is hidden. That way an Enter
            ' typed in txtFind applies the filter instead of picking a row. LeerDatos has to run
            ' before the close, because the grid is gone once the form disposes.
            LeerDatos()
            SelectItem = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The steps of each branch must stay in this order: fill the DataSet, bind the grid (which
    ''' creates its columns), hide or format columns by name, then place the current cell. Naming a
    ''' column before binding would find no such column.
    ''' </summary>
    Private Sub frmFraListados_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The / operator gives a Double, which is rounded when it is stored in the Integer
        ' position. For example, an MDIFra 1000 wide and a form 610 wide give Left = 195. The
        ' position is worked out from MDIFra's size only.
        Me.Left = (MDIFra.Width - Me.Width) / 2
        Me.Top = (MDIFra.Height - Me.Height) / 2

        pnlFind.Visible = False

        Dim myCmd As OleDbCommand

        ' Style 2 turns the form into a bare grid. It removes the toolbar, title and border, moves
        ' the grid to the corner and fits the height to it.
        If mEstilo = 2 Then
            ToolStrip1.Visible = False
            Me.Text = ""
            FormBorderStyle = Windows.Forms.FormBorderStyle.None

            dgvListados.Left = 0
            dgvListados.Top = 0
            Me.Height = dgvListados.Height
        End If
        ' Pick-list behaviour: whole rows, one at a time, no editing. With AllowUserToAddRows off
        ' there is no new-row placeholder, so RowCount - 1 is the last real row, which the Ultimo
        ' and Siguiente moves rely on.
        dgvListados.RowHeadersVisible = False
        dgvListados.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvListados.MultiSelect = False
        dgvListados.ReadOnly = True
        dgvListados.AllowUserToAddRows = False
        dgvListados.AllowUserToResizeColumns = False
        dgvListados.AllowUserToResizeRows = False

        Select Case mListado
            ' The ? marker is positional in OleDb, so the parameter is bound by its order and the
            ' name "Alb_Id" only serves to look it up. The query text set in mQryDs here is not
            ' the one that runs.
            Case "VerTabla"
                mQryDs = "SELECT * FROM Detalles"
                myCmd = New OleDbCommand
                myCmd.Connection = ConexionConBD
                myCmd.CommandText = "SELECT * FROM Detalles WHERE Alb_Id = ?"
                myCmd.Parameters.Add("Alb_Id", OleDbType.Integer)
                myCmd.Parameters("Alb_Id").Value = 3
                daListado = New OleDbDataAdapter(myCmd)
                Debug.Print(daListado.SelectCommand.CommandText)
                dsListado = New DataSet
                ' FillSchema with AddWithKey creates the table first with the source's column
                ' types and key. Fill then adds the rows. The search filter later reads those
                ' column types to decide between LIKE and a comparison.
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                ' Binding to the DefaultView rather than the table lets a RowFilter change which
                ' rows show without rebinding the grid.
                dgvListados.DataSource = dsListado.Tables(0).DefaultView
                ' FirstDisplayedScrollingRowIndex and Item(…, 0) both throw on a grid with no
                ' rows, hence the guard.
                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                    dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                End If
                ' Returning here skips the search-panel sizing and the SelectItem reset at the end
                ' of Load, for this case and the next one.
                Exit Sub
            ' Runs literal SQL with a fixed filter, ordered by LineaFra. No current cell is
            ' chosen, so the grid's own default applies.
            Case "VerTabla*"
                mQryDs = "SELECT * FROM Detalles WHERE Fra_Id = 3"
                mQryDs += " AND Detalles.Alb_Id IS NULL"
                mQryDs += " ORDER BY Detalles.LineaFra"

                daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                dsListado = New DataSet
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                dgvListados.DataSource = dsListado.Tables(0).DefaultView
                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                End If
                Exit Sub

            Case "Clientes"
                ' Style 0 adds a title and 40 pixels of frame around the grid: a 570 grid gives a
                ' 610 form. The else branch leaves no room beyond the grid's width.
                If mEstilo = 0 Then
                    Me.Text = "Listado de Clientes."
                    dgvListados.Width = 570
                    Me.Width = 610
                Else
                    dgvListados.Width = 570
                    Me.Width = 570
                End If
                If mQryDs = "" Then
                    mQryDs = "SELECT * FROM Clientes"
                End If

                daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                dsListado = New DataSet
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                dgvListados.DataSource = dsListado.Tables(0).DefaultView

                ' Columns are hidden rather than removed. Cl_Id, Direccion, RIva_Id and the rest
                ' stay in the grid, and LeerDatos reads them by name.
                For Each oCol As DataGridViewColumn In dgvListados.Columns
                    oCol.Visible = False
                Next
                dgvListados.Columns("Codigo").Visible = True
                dgvListados.Columns("Nombre").Visible = True
                dgvListados.Columns("Nombre").Width = 250
                dgvListados.Columns("Poblacion").Visible = True
                dgvListados.Columns("NIF").Visible = True

                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                    ' The current cell is set on a visible column, because setting CurrentCell to
                    ' a hidden column's cell throws. The toolbar moves keep this column too.
                    dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                End If


            Case "Productos"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Productos."
                    dgvListados.Width = 670
                    Me.Width = 710
                Else
                    dgvListados.Width = 670
                    Me.Width = 670
                End If

                If mQryDs = "" Then
                    ' The aliases FamNombre and ProdNombre keep the two Nombre columns apart.
                    ' LeerDatos reads these aliases together with Nemo, Fam_Id and Unidades, so a
                    ' custom QryDs must return the same names.
                    mQryDs = "SELECT Familias.Nombre as FamNombre,Familias.Nemo,Productos.Prod_Id,Productos.Codigo,Productos.Nombre as ProdNombre,Productos.Unidades,Productos.Precio,Productos.Dto,Productos.Fam_Id"
                    mQryDs += " FROM Familias INNER JOIN Productos"
                    mQryDs += " ON Familias.Fam_Id = Productos.Fam_Id"
                    mQryDs += " ORDER BY Productos.Codigo;"
                End If

                daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                dsListado = New DataSet
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                dgvListados.DataSource = dsListado.Tables(0).DefaultView

                For Each oCol As DataGridViewColumn In dgvListados.Columns
                    oCol.Visible = False
                Next
                dgvListados.Columns("Codigo").Visible = True
                dgvListados.Columns("FamNombre").Visible = True
                dgvListados.Columns("ProdNombre").Visible = True
                dgvListados.Columns("ProdNombre").Width = 250
                dgvListados.Columns("Precio").Visible = True
                dgvListados.Columns("Dto").Visible = True
                dgvListados.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' With an English culture, 1234.5 shows as "1,234.50". The group and decimal marks
                ' follow the current culture, and the underlying value stays unrounded.
                dgvListados.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
                dgvListados.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgvListados.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                    dgvListados.CurrentCell = dgvListados.Item("ProdNombre", 0)
                End If

            Case "Albaranes"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Albaranes."
                    dgvListados.Width = 670
                    Me.Width = 710
                Else
                    dgvListados.Width = 670
                    Me.Width = 670
                End If
                If mQryDs = "" Then
                    ' Nombre here is the customer's name from the join. It is the column that is
                    ' shown, searched and widened below.
                    mQryDs = "SELECT Albaranes.Alb_Id,Albaranes.Numero,Albaranes.Fecha,Clientes.Nombre,Albaranes.Importe,Albaranes.FraNum FROM Albaranes INNER JOIN Clientes ON Albaranes.Cl_Id = Clientes.Cl_Id ORDER BY Albaranes.Numero"
                End If

                daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                dsListado = New DataSet
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                dgvListados.DataSource = dsListado.Tables(0).DefaultView

                For Each oCol As DataGridViewColumn In dgvListados.Columns
                    oCol.Visible = False
                Next
                dgvListados.Columns("Numero").Visible = True
                dgvListados.Columns("Fecha").Visible = True
                dgvListados.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvListados.Columns("Nombre").Visible = True
                dgvListados.Columns("Nombre").Width = 250
                dgvListados.Columns("Importe").Visible = True
                dgvListados.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgvListados.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
                dgvListados.Columns("FraNum").Visible = True
                ' Only the header text changes. The column's Name stays FraNum, and that is what
                ' the search label shows and the filter uses.
                dgvListados.Columns("FraNum").HeaderText = "Fra Nº"
                dgvListados.Columns("FraNum").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                    dgvListados.CurrentCell = dgvListados.Item("Numero", 0)
                End If

            Case "Facturas"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Facturas."
                    dgvListados.Width = 570
                    Me.Width = 610
                Else
                    dgvListados.Width = 570
                    Me.Width = 570
                End If
                If mQryDs = "" Then
                    ' Same layout as Albaranes, without FraNum. LeerDatos reads only Fra_Id,
                    ' Numero and Fecha from it.
                    mQryDs = "SELECT Facturas.Fra_Id,Facturas.Numero,Facturas.Fecha,Clientes.Nombre,Facturas.Importe FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id ORDER BY Facturas.Numero"
                End If

                daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                dsListado = New DataSet
                daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daListado.FillSchema(dsListado, SchemaType.Source)
                daListado.Fill(dsListado)
                dgvListados.DataSource = dsListado.Tables(0).DefaultView

                For Each oCol As DataGridViewColumn In dgvListados.Columns
                    oCol.Visible = False
                Next
                dgvListados.Columns("Numero").Visible = True
                dgvListados.Columns("Fecha").Visible = True
                dgvListados.Columns("Fecha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvListados.Columns("Nombre").Visible = True
                dgvListados.Columns("Nombre").Width = 250
                dgvListados.Columns("Importe").Visible = True
                dgvListados.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgvListados.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
                If dgvListados.RowCount > 0 Then
                    dgvListados.FirstDisplayedScrollingRowIndex = 0
                    dgvListados.CurrentCell = dgvListados.Item("Numero", 0)
                End If


            Case "Familias"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Familias."
                    dgvListados.Width = 270
                    Me.Width = 310
                Else
                    dgvListados.Width = 270
                    Me.Width = 270
                End If

                If mQryDs = "" Then
                    ' Familias keeps Fam_Id and Nemo hidden. Only Nombre is shown, but LeerDatos
                    ' copies all three.
                    mQryDs = "SELECT * FROM Familias"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250

                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If

            Case "Iva"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Iva."
                    dgvListados.Width = 470
                    Me.Width = 510
                Else
                    dgvListados.Width = 470
                    Me.Width = 470
                End If

                If mQryDs = "" Then
                    mQryDs = "SELECT * FROM Iva"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    ' In this table a column shares the table's name Iva. Its Name is what both
                    ' the search label and the filter expression use.
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250
                    dgvListados.Columns("Iva").Visible = True
                    dgvListados.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    dgvListados.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"
                    dgvListados.Columns("Rec").Visible = True
                    dgvListados.Columns("Rec").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    dgvListados.Columns("Rec").DefaultCellStyle.Format = "#,##0.00"

                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If

            Case "FP"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Formas de Pago."
                    dgvListados.Width = 520
                    Me.Width = 560
                Else
                    dgvListados.Width = 520
                    Me.Width = 520
                End If

                If mQryDs = "" Then
                    mQryDs = "SELECT * FROM FP"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250
                    dgvListados.Columns("Plazos").Visible = True
                    dgvListados.Columns("Plazos").Width = 75
                    dgvListados.Columns("Plazos").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    dgvListados.Columns("PDias").Visible = True
                    dgvListados.Columns("PDias").Width = 75
                    dgvListados.Columns("PDias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    dgvListados.Columns("MDias").Visible = True
                    dgvListados.Columns("MDias").Width = 75
                    dgvListados.Columns("MDias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' DM gets a narrow 25-pixel column next to the three 75-pixel numeric ones,
                    ' inside the 520-pixel grid.
                    dgvListados.Columns("DM").Visible = True
                    dgvListados.Columns("DM").Width = 25


                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If


            Case "Campañas"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Campañas."
                    dgvListados.Width = 370
                    Me.Width = 410
                Else
                    dgvListados.Width = 370
                    Me.Width = 370
                End If


                If mQryDs = "" Then
                    ' The Campañas listing reads table CFra. LeerDatos needs its CFra_Id, Nombre
                    ' and Doc columns.
                    mQryDs = "SELECT * FROM CFra"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250
                    dgvListados.Columns("Doc").Visible = True
                    dgvListados.Columns("Doc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If
            Case "EstRec"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Estados de Recibos."
                    dgvListados.Width = 270
                    Me.Width = 310
                Else
                    dgvListados.Width = 270
                    Me.Width = 270
                End If

                If mQryDs = "" Then
                    ' Only Nombre is visible. ER_Id stays hidden for LeerDatos.
                    mQryDs = "SELECT * FROM EstRec"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250

                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If

            Case "RIva"
                If mEstilo = 0 Then
                    Me.Text = "Listado de Regimenes de Iva."
                    dgvListados.Width = 270
                    Me.Width = 310
                Else
                    dgvListados.Width = 270
                    Me.Width = 270
                End If

                If mQryDs = "" Then
                    ' Same layout as EstRec: Nombre shown, and RIva_Id kept hidden for LeerDatos.
                    mQryDs = "SELECT * FROM RIva"
                End If

                If mQryDs <> "" Then
                    daListado = New OleDbDataAdapter(mQryDs, ConexionConBD)
                    dsListado = New DataSet
                    daListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daListado.FillSchema(dsListado, SchemaType.Source)
                    daListado.Fill(dsListado)
                    dgvListados.DataSource = dsListado.Tables(0).DefaultView

                    For Each oCol As DataGridViewColumn In dgvListados.Columns
                        oCol.Visible = False
                    Next
                    dgvListados.Columns("Nombre").Visible = True
                    dgvListados.Columns("Nombre").Width = 250

                    If dgvListados.RowCount > 0 Then
                        dgvListados.FirstDisplayedScrollingRowIndex = 0
                        dgvListados.CurrentCell = dgvListados.Item("Nombre", 0)
                    End If
                End If

        End Select
        ' The panel follows whatever width the branch set. For a 610 form: panel 550 at left 20,
        ' text box 530, label 525.
        pnlFind.Width = Me.Width - 60
        pnlFind.Left = 20
        txtFind.Width = pnlFind.Width - 20
        lblFind.Width = pnlFind.Width - 25

        txtFind.Left = 10
        lblFind.Left = 15

        ' Cleared on every load that reaches this point. Only Enter, a double-click and Aceptar
        ' set it True, so Escape and Salir leave it False for the caller.
        SelectItem = False
        ' The grid gets focus so the arrow keys and Enter act on rows at once.
        dgvListados.Focus()
    End Sub

    ''' <summary>
    ''' Items are dispatched by their Text, so renaming an item's Text in the designer disconnects
    ''' it. Moves keep the current cell's column, which is a shown one, in the target row. At the
    ''' first or last row the matching move does nothing.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        Dim fila As Integer

        Select Case e.ClickedItem.Text
            Case "Inicio"
                If Not IsNothing(dgvListados.CurrentCell) Then
                    fila = dgvListados.CurrentCell.RowIndex
                    If fila > 0 Then
                        dgvListados.CurrentCell = dgvListados.Item(dgvListados.CurrentCell.ColumnIndex, 0)
                    End If
                End If
            Case "Anterior"
                If Not IsNothing(dgvListados.CurrentCell) Then
                    fila = dgvListados.CurrentCell.RowIndex
                    If fila > 0 Then
                        fila = fila - 1
                        dgvListados.CurrentCell = dgvListados.Item(dgvListados.CurrentCell.ColumnIndex, fila)
                    End If
                End If
            Case "Siguiente"
                If Not IsNothing(dgvListados.CurrentCell) Then
                    fila = dgvListados.CurrentCell.RowIndex
                    ' Guarding with RowCount - 1 stops a move past the last row, which would make
                    ' Item throw.
                    If fila < dgvListados.RowCount - 1 Then
                        fila = fila + 1
                        dgvListados.CurrentCell = dgvListados.Item(dgvListados.CurrentCell.ColumnIndex, fila)
                    End If
                End If
            Case "Ultimo"
                If Not IsNothing(dgvListados.CurrentCell) Then
                    fila = dgvListados.CurrentCell.RowIndex
                    If fila < dgvListados.RowCount - 1 Then
                        dgvListados.CurrentCell = dgvListados.Item(dgvListados.CurrentCell.ColumnIndex, dgvListados.RowCount - 1)
                    End If
                End If
            Case "Aceptar"
                ' Same sequence as Enter and double-click: copy the row, flag the selection,
                ' close.
                LeerDatos()
                SelectItem = True
                Me.Close()
            Case "Salir"
                Me.Close()
        End Select
        ' Keyboard focus goes back to the grid after any button, so the arrow keys keep moving
        ' through rows.
        dgvListados.Focus()
    End Sub

    Private Sub dgvListados_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvListados.ColumnHeaderMouseClick

        ' Only the right button opens the search. Left clicks are left to the grid's own header
        ' handling.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mColumFiltro = e.ColumnIndex
            ' For generated columns the grid column's Name is the data column's name. The filter
            ' code relies on that to find the column's type in the DataTable.
            lblFind.Text = "Buscar en Columna : " & dgvListados.Columns(mColumFiltro).Name
            ' The box starts empty, so pressing Enter straight away clears any filter and shows
            ' every row.
            txtFind.Text = ""
            pnlFind.Show()
            txtFind.Focus()
        End If
    End Sub

    Private Sub dgvListados_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvListados.CellDoubleClick
        ' LeerDatos reads the current cell's row rather than e.RowIndex, so the row copied is the
        ' one that is selected.
        LeerDatos()
        SelectItem = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the current row into the record variable for the active listing, reading cells by
    ''' column name whether or not they are visible. rowIndex is a position in the grid, so under a
    ''' filter or sort it still names the row shown. Fields are assigned in order. If one fails,
    ''' such as a missing column or a DBNull going into a typed field, the message is shown, earlier
    ''' fields keep their new values and later ones keep their old ones. The VerTabla listings have
    ''' no case here and copy nothing.
    ''' </summary>
    Private Sub LeerDatos()
        If dgvListados.CurrentCell Is Nothing Then
            Exit Sub
        End If
        ' A null CurrentCell, as in an empty or fully filtered grid, returns early and leaves
        ' every record untouched.
        Dim rowIndex As Integer = dgvListados.CurrentCell.RowIndex

        Try
            Select Case mListado
                Case "Clientes"
                    regCli.Cl_Id = dgvListados.Item("Cl_Id", rowIndex).Value
                    regCli.Codigo = dgvListados.Item("Codigo", rowIndex).Value
                    regCli.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                    regCli.Direccion = dgvListados.Item("Direccion", rowIndex).Value
                    regCli.CodPostal = dgvListados.Item("CodPostal", rowIndex).Value
                    regCli.Poblacion = dgvListados.Item("Poblacion", rowIndex).Value
                    regCli.Provincia = dgvListados.Item("Provincia", rowIndex).Value
                    regCli.NIF = dgvListados.Item("NIF", rowIndex).Value
                    regCli.RIva_Id = dgvListados.Item("RIva_Id", rowIndex).Value

                Case "Productos"
                    regProd.Prod_Id = dgvListados.Item("Prod_Id", rowIndex).Value
                    regProd.Codigo = dgvListados.Item("Codigo", rowIndex).Value
                    regProd.Nombre = dgvListados.Item("ProdNombre", rowIndex).Value
                    regProd.Unidades = dgvListados.Item("Unidades", rowIndex).Value
                    regProd.Precio = dgvListados.Item("Precio", rowIndex).Value
                    regProd.Dto = dgvListados.Item("Dto", rowIndex).Value
                    regProd.Fam_Id = dgvListados.Item("Fam_Id", rowIndex).Value
                    regProd.FNemo = dgvListados.Item("Nemo", rowIndex).Value
                    regProd.FNombre = dgvListados.Item("FamNombre", rowIndex).Value

                Case "Albaranes"
                    regAlb.Alb_Id = dgvListados.Item("Alb_Id", rowIndex).Value
                    regAlb.numero = dgvListados.Item("Numero", rowIndex).Value
                    regAlb.fecha = dgvListados.Item("Fecha", rowIndex).Value

                Case "Facturas"
                    regFra.Fra_Id = dgvListados.Item("Fra_Id", rowIndex).Value
                    regFra.numero = dgvListados.Item("Numero", rowIndex).Value
                    regFra.fecha = dgvListados.Item("Fecha", rowIndex).Value

                Case "Familias"
                    regFam.Fam_Id = dgvListados.Item("Fam_Id", rowIndex).Value
                    regFam.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                    regFam.Nemo = dgvListados.Item("Nemo", rowIndex).Value

                Case "Iva"
                    regIva.Iva_Id = dgvListados.Item("Iva_Id", rowIndex).Value
                    regIva.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                    regIva.Iva = dgvListados.Item("Iva", rowIndex).Value
                    regIva.Rec = dgvListados.Item("Rec", rowIndex).Value

                Case "FP"
                    regFP.FP_Id = dgvListados.Item("FP_Id", rowIndex).Value
                    regFP.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                    regFP.Plazos = dgvListados.Item("Plazos", rowIndex).Value
                    regFP.PDias = dgvListados.Item("PDias", rowIndex).Value
                    regFP.MDias = dgvListados.Item("MDias", rowIndex).Value
                    regFP.DM = dgvListados.Item("DM", rowIndex).Value

                Case "Campañas"
                    regCFra.CFra_Id = dgvListados.Item("CFra_Id", rowIndex).Value
                    regCFra.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                    ' Doc alone goes through ValString with 0 and "" before it is stored, unlike
                    ' the other fields, which are assigned straight from the cell.
                    regCFra.Doc = ValString(dgvListados.Item("Doc", rowIndex).Value, 0, "")

                Case "EstRec"
                    regER.ER_Id = dgvListados.Item("ER_Id", rowIndex).Value
                    regER.Nombre = dgvListados.Item("Nombre", rowIndex).Value
                Case "RIva"
                    regRIva.RIva_Id = dgvListados.Item("RIva_Id", rowIndex).Value
                    regRIva.Nombre = dgvListados.Item("Nombre", rowIndex).Value
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Escape closes the panel without touching the current filter. Enter turns the text into a
    ''' RowFilter for the column chosen by right-click.
    ''' </summary>
    Private Sub txtFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFind.KeyPress
        'escape
        If e.KeyChar = System.Convert.ToChar(Keys.Escape) Then
            pnlFind.Hide()
            e.Handled = True
        End If

        If e.KeyChar = System.Convert.ToChar(Keys.Enter) Then
            ' Any error, such as an invalid filter expression, is shown in a message box. The
            ' previous filter stays.
            Try
                Dim stFiltro As String = dgvListados.Columns(mColumFiltro).Name
                ' The type is taken from the DataTable column with the grid column's name. Text
                ' columns get a substring match, and all others get a comparison.
                If dsListado.Tables(0).Columns(stFiltro).DataType Is GetType(String) Then
                    If txtFind.Text = "" Then
                        stFiltro = ""
                    Else
                        ' Quotes are doubled for the filter syntax. For example, Nombre with the
                        ' text O'Neil gives "Nombre like '*O''Neil*'", which matches the name
                        ' anywhere in the value.
                        stFiltro = stFiltro & " like '*" & txtFind.Text.Replace("'", "''") & "*'"
                    End If
                Else
                    If txtFind.Text = "" Then
                        stFiltro = ""
                    Else
                        ' With no operator present, equality is assumed: Numero and 15 give
                        ' "Numero = 15". If the text already holds =, < or >, it is appended as
                        ' typed: ">100" gives "Numero >100", and "<>3" gives "Numero <>3".
                        If txtFind.Text.IndexOf("=") = -1 And txtFind.Text.IndexOf("<") = -1 And txtFind.Text.IndexOf(">") = -1 Then
                            stFiltro = stFiltro & " = " & txtFind.Text
                        Else
                            stFiltro = stFiltro & " " & txtFind.Text
                        End If
                    End If
                End If
                ' consulta de tratamiento de cadenas
                dsListado.Tables(0).DefaultView.RowFilter = stFiltro
                ' Marking Enter as handled stops the text box from processing the key further once
                ' the filter has been applied.
                e.Handled = True
                pnlFind.Hide()
                dgvListados.Focus()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If


    End Sub

    Private Sub txtFind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.LostFocus
        ' Clicking away from the box hides the panel without applying its text, so the last
        ' confirmed filter stays in force.
        If pnlFind.Visible = True Then
            pnlFind.Hide()
        End If

    End Sub

End Class
