' Maintains campaigns: the first tab lists the CFra records, and the detail tab shows an unbound
' grid of the selected campaign's CDFra lines, which can be edited and saved. The list is bound to
' the Campañas table of the shared dsBase. MostrarDatos loads the current campaign's lines into
' dgvDetalles, and GuardarDatos either inserts a new campaign name or writes the grid lines back
' to CDFra. Edits in the lines set mFichaChange, which drives the save prompts when the user
' navigates, changes tab or closes the form. Product and VAT pickers are modal forms; their choice
' reaches this form through SelectItem, regProd and regIva.
Option Explicit On
Public Class frmFraCampañas
    ''' <summary>
    ''' Holds the Campañas table filled from CFra, plus the Conceptos and CDFra tables that
    ''' MostrarDatos and GuardarDatos drop and rebuild for each campaign.
    ''' </summary>
    Dim dsBase As DataSet
    ''' <summary>
    ''' Adapter for CFra with builder-generated commands, used by Load, GuardarDatos, EliminarDatos
    ''' and the Update on close.
    ''' </summary>
    Dim daCampañas As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Recreated by each MostrarDatos call and disposed at its end.
    ''' </summary>
    Dim daConceptos As OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Set by any key typed in a line editor, by Delete, by F3 and by every ToolStrip2 button.
    ''' While it is True, leaving the record, the tab or the form asks whether to save.
    ''' </summary>
    Dim mFichaChange As Boolean
    ''' <summary>
    ''' True from Nuevo until txtFicha loses focus or the insert completes. It selects the insert
    ''' path in GuardarDatos.
    ''' </summary>
    Dim mFichaNew As Boolean
    ''' <summary>
    ''' The grid's current editing control, captured in EditingControlShowing so the KeyPress filter
    ''' can read and rewrite its text.
    ''' </summary>
    Dim WithEvents currentEditor As Control

    ''' <summary>
    ''' Tooltips for the five document buttons over the campaign list, created once in Load.
    ''' </summary>
    Dim tipbtnDocAlbaran As ToolTip
    Dim tipbtnDocFactura As ToolTip
    Dim tipbtnDocAlbFra As ToolTip
    Dim tipbtnDocNinguno As ToolTip
    Dim tipbtnDocBorrar As ToolTip

    ''' <summary>
    ''' Order matters: pending Doc changes are written first, then the lines or new name are
    ''' optionally saved, then the form is disposed.
    ''' </summary>
    Private Sub frmFraCampañas_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Doc changes made with the document buttons stay in the DataSet until this Update. They
        ' are written before the save prompt for the lines; the list's current row may still be
        ' in edit, so its edit is ended first.
        Me.BindingContext(dsBase, "Campañas").EndCurrentEdit()
        daCampañas.Update(dsBase, "Campañas")
        If mFichaChange = True Then
            ' Answering No discards the line edits, because they exist only in dgvDetalles.
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
        End If
        Me.Dispose()
    End Sub
    ' ************************************************************************************************************************************
    '																						                        LOAD DEL FORMULARIO
    ' ************************************************************************************************************************************
    Private Sub frmFraCampañas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSql As String
        Dim cmdBuilder As OleDb.OleDbCommandBuilder

        sSql = "SELECT * FROM CFra"
        daCampañas = New OleDb.OleDbDataAdapter(sSql, modSyroRex.ConexionConBD)
        ' The builder derives UPDATE, INSERT and DELETE from the SELECT. The commands are fetched
        ' once here and reused for every Update of Campañas.
        cmdBuilder = New OleDb.OleDbCommandBuilder(daCampañas)
        daCampañas.UpdateCommand = cmdBuilder.GetUpdateCommand
        daCampañas.InsertCommand = cmdBuilder.GetInsertCommand
        daCampañas.DeleteCommand = cmdBuilder.GetDeleteCommand

        dsBase = New DataSet()
        ' AddWithKey gives the filled table its primary key. A later Fill into Campañas without
        ' Clear, as in EliminarDatos, therefore refreshes rows by key instead of appending
        ' duplicates.
        daCampañas.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey
        daCampañas.FillSchema(dsBase, SchemaType.Source, "CFra")
        daCampañas.Fill(dsBase, "Campañas")

        dgvList.DataSource = dsBase
        dgvList.DataMember = dsBase.Tables("Campañas").TableName
        dgvList.RowHeadersVisible = False   'Para que no permita añadir registros vacios
        dgvList.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvList.MultiSelect = False
        ' The list is read-only for the user, so Doc is changed only through the document buttons.
        dgvList.ReadOnly = True
        dgvList.AllowUserToAddRows = False
        dgvList.AllowUserToDeleteRows = False
        dgvList.AllowUserToResizeColumns = False
        dgvList.AllowUserToResizeRows = False

        Dim column As DataGridViewColumn
        ' Every column is hidden and unsortable. Because the grid is never sorted, a grid row
        ' index is also the index of the same row in the Campañas table, which EliminarDatos
        ' relies on.
        For Each column In Me.dgvList.Columns
            column.Visible = False
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        'aqui modifica la grid de busqueda de clientes
        dgvList.Columns("Nombre").Visible = True
        dgvList.Columns("Nombre").Width = 250

        dgvList.Columns("Doc").Visible = True
        dgvList.Columns("Doc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' On an empty CFra there is no row 0, so the current cell stays unset and the navigation
        ' buttons do nothing.
        If dgvList.RowCount > 0 Then
            dgvList.FirstDisplayedScrollingRowIndex = 0
            dgvList.CurrentCell = dgvList("Nombre", 0)
        End If

        '	*****************************************************************************************************************************************
        '							Aqui inicia la parte FICHA
        '	*****************************************************************************************************************************************
        dgvDetalles.RowHeadersVisible = False   'Para que no selccione filas y permita añadir registros vacios

        ' Cell selection lets the product picker and F3 choose their action from the current
        ' column.
        dgvDetalles.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvDetalles.MultiSelect = False
        dgvDetalles.AllowUserToAddRows = False
        dgvDetalles.AllowUserToDeleteRows = False
        dgvDetalles.AllowUserToResizeColumns = False
        dgvDetalles.AllowUserToResizeRows = False

        ' These column names are used as keys throughout the form. Fam_Id, Prod_Id and Iva_Id are
        ' hidden but carry the values that are saved.
        dgvDetalles.Columns.Add("LineaAlb", "Nº")
        dgvDetalles.Columns.Add("Doc", "Doc")
        dgvDetalles.Columns.Add("Fam_Id", "Fam_Id")
        dgvDetalles.Columns.Add("Fam", "Fam")
        dgvDetalles.Columns.Add("Prod_Id", "Prod_Id")
        dgvDetalles.Columns.Add("Codigo", "Codigo")
        dgvDetalles.Columns.Add("Concepto", "Concepto")
        dgvDetalles.Columns.Add("Unidades", "Unidades")
        dgvDetalles.Columns.Add("Precio", "Precio")
        dgvDetalles.Columns.Add("Dto", "Dto")
        dgvDetalles.Columns.Add("Importe", "Importe")
        dgvDetalles.Columns.Add("Iva_Id", "Iva_Id")
        dgvDetalles.Columns.Add("Iva", "Iva")

        dgvDetalles.Columns("LineaAlb").Width = 25
        dgvDetalles.Columns("Doc").Width = 25
        dgvDetalles.Columns("Fam_Id").Visible = False
        dgvDetalles.Columns("Fam").Width = 50
        dgvDetalles.Columns("Prod_Id").Visible = False
        dgvDetalles.Columns("Codigo").Width = 100
        dgvDetalles.Columns("Concepto").Width = 250
        dgvDetalles.Columns("Unidades").Width = 100
        dgvDetalles.Columns("Precio").Width = 100
        dgvDetalles.Columns("Dto").Width = 50
        dgvDetalles.Columns("Importe").Width = 100
        dgvDetalles.Columns("Iva_Id").Visible = False
        dgvDetalles.Columns("Iva").Width = 50

        dgvDetalles.Columns("Unidades").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Unidades").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"
        dgvDetalles.Columns("Iva").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvDetalles.Columns("Iva").DefaultCellStyle.Format = "#,##0.00"

        ' These columns are filled only by code: the pickers set Fam, Codigo and Iva, and
        ' CellEndEdit sets Importe.
        dgvDetalles.Columns("LineaAlb").ReadOnly = True
        dgvDetalles.Columns("Fam").ReadOnly = True
        dgvDetalles.Columns("Codigo").ReadOnly = True
        dgvDetalles.Columns("Importe").ReadOnly = True
        dgvDetalles.Columns("Iva").ReadOnly = True

        Dim column2 As DataGridViewColumn
        For Each column2 In Me.dgvDetalles.Columns
            column2.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Ten empty lines give a new campaign room to type. Any that still have no Concepto are
        ' dropped by GuardarDatos.
        dgvDetalles.RowCount = 10
        For Each Row As DataGridViewRow In dgvDetalles.Rows
            Row.Cells("LineaAlb").Value = Row.Index + 1
            Row.Cells("Doc").Value = "T"
        Next
        '	*****************************************************************************************************************************************
        '							Aqui creamos los ToolTip para los botones de los documentos
        '	*****************************************************************************************************************************************
        tipbtnDocNinguno = New ToolTip()
        tipbtnDocNinguno.SetToolTip(btnDocNinguno, "Poner Inactivo")

        tipbtnDocAlbaran = New ToolTip()
        tipbtnDocAlbaran.SetToolTip(btnDocAlbaran, "(A) Activar en Albaranes")

        tipbtnDocFactura = New ToolTip()
        tipbtnDocFactura.SetToolTip(btnDocFactura, "(F) Activar en Facturas")

        tipbtnDocAlbFra = New ToolTip()
        tipbtnDocAlbFra.SetToolTip(btnDocAlbFra, "(T) Activar en Ambas : Albaranes y Facturas")

        tipbtnDocBorrar = New ToolTip()
        tipbtnDocBorrar.SetToolTip(btnDocBorrar, "Desactivar todas")

        '	*****************************************************************************************************************************************
        '							Aqui terminan las modificaciones de la parte ficha 
        '	*****************************************************************************************************************************************
        txtFicha.ReadOnly = True
        mFichaChange = False
        mFichaNew = False
        ' SelectItem is cleared so that only a pick made in a later dialog copies regProd or
        ' regIva into a line.
        SelectItem = False
        TabControl1.SelectedIndex = 0
        ' Show makes the form visible before the list is focused, since Focus has no effect on a
        ' control that is not yet shown.
        Show()
        dgvList.Focus()
    End Sub
    ' ************************************************************************************************************************************
    '																							                    TAB CONTROL DE NAVEGACION
    ' ************************************************************************************************************************************
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex > 0 Then
            MostrarDatos()
        Else
            If mFichaChange = True Then
                If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                    GuardarDatos()
                End If
            End If
            mFichaChange = False
            mFichaNew = False
            dgvList.Focus()
        End If
    End Sub
    ' ************************************************************************************************************************************
    '																					                        ToolStrip1_ItemClicked
    ' ************************************************************************************************************************************
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        Dim iPos As Integer
        If mFichaChange = True And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                GuardarDatos()
            End If
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Inicio"
                ' Each move puts the current cell in column 1 of the target row and reloads the
                ' lines. A move past either end only refocuses the list. For example, with 5 rows
                ' and row 4 current, Siguiente is ignored because 4 is not below 4, while Anterior
                ' goes to row 3.
                If Not IsNothing(dgvList.CurrentCell) Then
                    iPos = dgvList.CurrentCell.RowIndex
                    If iPos > 0 Then
                        dgvList.CurrentCell = dgvList(1, 0)
                        MostrarDatos()
                    End If
                End If
                dgvList.Focus()

            Case "Anterior"
                If Not IsNothing(dgvList.CurrentCell) Then
                    iPos = dgvList.CurrentCell.RowIndex
                    If iPos > 0 Then
                        iPos = iPos - 1
                        dgvList.CurrentCell = dgvList(1, iPos)
                        MostrarDatos()
                    End If
                End If
                dgvList.Focus()

            Case "Siguiente"
                If Not IsNothing(dgvList.CurrentCell) Then
                    iPos = dgvList.CurrentCell.RowIndex
                    If iPos < dgvList.RowCount - 1 Then
                        iPos = iPos + 1
                        dgvList.CurrentCell = dgvList(1, iPos)
                        MostrarDatos()
                    End If
                End If
                dgvList.Focus()

            Case "Ultimo"
                If Not IsNothing(dgvList.CurrentCell) Then
                    iPos = dgvList.CurrentCell.RowIndex
                    If iPos < dgvList.RowCount - 1 Then
                        dgvList.CurrentCell = dgvList(1, dgvList.RowCount - 1)
                        MostrarDatos()
                    End If
                End If
                dgvList.Focus()

            ' Nuevo only unlocks txtFicha. The row is inserted by GuardarDatos, and only while
            ' mFichaNew is still True.
            Case "Nuevo"
                mFichaNew = True
                txtFicha.ReadOnly = False
                txtFicha.Focus()

            Case "Guardar"
                GuardarDatos()
                dgvList.Focus()

            ' Eliminar runs without a confirmation prompt.
            Case "Eliminar"
                EliminarDatos()
                dgvList.Focus()

            Case "Salir"
                Me.Close()
        End Select
    End Sub
    ' ************************************************************************************************************************************
    '						                                                                ToolStrip2 DETALLES FACTURAS
    ' ************************************************************************************************************************************
    Private Sub ToolStrip2_ItemClicked1(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Dim i, ii As Integer
        Dim nU, nP, nD, nI As Double
        Dim cCell As DataGridViewCell
        mFichaChange = True
        Select Case e.ClickedItem.Text
            Case "Añadir Fila"
                dgvDetalles.Rows.Add()
                ' The new row goes to the end, and the cursor moves to it in the same column it
                ' was in.
                dgvDetalles.CurrentCell = Me.dgvDetalles.Item(dgvDetalles.CurrentCell.ColumnIndex, dgvDetalles.Rows.Count - 1)
            Case "Insertar Fila"
                If IsNothing(dgvDetalles.CurrentCell) Then
                    ' With no current cell there is no column to keep, so the cursor goes to the
                    ' new row's first column.
                    dgvDetalles.Rows.Add()
                    dgvDetalles.CurrentCell = Me.dgvDetalles.Item("LineaAlb", dgvDetalles.Rows.Count - 1)
                Else
                    ' Rows.Insert places the blank row at the current index, pushing the current
                    ' line down one. The cursor stays on the new row in the same column.
                    i = dgvDetalles.CurrentRow.Index
                    dgvDetalles.Rows.Insert(i, 1)
                    dgvDetalles.CurrentCell = Me.dgvDetalles.Item(dgvDetalles.CurrentCell.ColumnIndex, i)
                End If
            Case "Borrar Fila"
                ' Borrar Fila blanks every cell except LineaAlb and Doc and keeps the row. With
                ' Concepto empty, GuardarDatos removes the row on the next save.
                For Each cCell In dgvDetalles.Rows(dgvDetalles.CurrentRow.Index).Cells
                    If dgvDetalles.Columns(cCell.ColumnIndex).Name <> "LineaAlb" And dgvDetalles.Columns(cCell.ColumnIndex).Name <> "Doc" Then
                        cCell.Value = ""
                    End If
                Next
            Case "Borrar Todo"
                dgvDetalles.Rows.Clear()
                dgvDetalles.RowCount = 1
                For Each Row As DataGridViewRow In dgvDetalles.Rows
                    Row.Cells("LineaAlb").Value = Row.Index + 1
                    Row.Cells("Doc").Value = "T"
                Next
            Case "Eliminar Fila"
                dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
            Case "Mover Arriba"
                ' Moving swaps the values of every column, hidden ids included, between the two
                ' rows instead of moving the row object, and the cursor follows the line. The
                ' first row cannot move up and the last cannot move down.
                If dgvDetalles.CurrentRow.Index > 0 Then
                    i = dgvDetalles.CurrentRow.Index
                    ii = dgvDetalles.CurrentCell.ColumnIndex
                    For s = 0 To dgvDetalles.Columns.Count - 1
                        Dim temp = dgvDetalles(s, i).Value
                        dgvDetalles(s, i).Value = dgvDetalles(s, i - 1).Value
                        dgvDetalles(s, i - 1).Value = temp
                    Next
                    dgvDetalles.CurrentCell = Me.dgvDetalles.Item(ii, i - 1)
                End If
            Case "Mover Abajo"
                If dgvDetalles.CurrentRow.Index < dgvDetalles.RowCount - 1 Then
                    i = dgvDetalles.CurrentRow.Index
                    ii = dgvDetalles.CurrentCell.ColumnIndex
                    For s = 0 To dgvDetalles.Columns.Count - 1
                        Dim temp = dgvDetalles(s, i).Value
                        dgvDetalles(s, i).Value = dgvDetalles(s, i + 1).Value
                        dgvDetalles(s, i + 1).Value = temp
                    Next
                    dgvDetalles.CurrentCell = Me.dgvDetalles.Item(ii, i + 1)
                End If
            Case "Listado Productos"
                ' In the Iva column the VAT picker opens only for lines whose Prod_Id is above 1.
                ' Free-text lines get Prod_Id 1 in CellEndEdit and blank lines have none, so
                ' neither can take a VAT rate this way. Any other column opens the product picker.
                If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                    If ValCDbl(dgvDetalles("Prod_Id", dgvDetalles.CurrentRow.Index).Value) > 1 Then
                        frmFraFichaIVA.Tag = "Salir"
                        frmFraFichaIVA.ShowDialog()
                        If SelectItem = True Then
                            i = dgvDetalles.CurrentRow.Index
                            dgvDetalles("Iva_Id", i).Value = regIva.Iva_Id
                            dgvDetalles("Iva", i).Value = regIva.Iva
                        End If
                    End If
                Else
                    frmFraFichaProductos.Tag = "Salir"
                    frmFraFichaProductos.ShowDialog()
                    If SelectItem = True Then
                        i = dgvDetalles.CurrentRow.Index
                        ' LineaAlb is written here as the zero-based index, but the renumbering
                        ' loop after the Select sets it to i + 1.
                        dgvDetalles("LineaAlb", i).Value = i
                        dgvDetalles("Doc", i).Value = "T"
                        dgvDetalles("Fam_Id", i).Value = regProd.Fam_Id
                        dgvDetalles("Fam", i).Value = regProd.FNombre
                        dgvDetalles("Prod_Id", i).Value = regProd.Prod_Id
                        dgvDetalles("Codigo", i).Value = regProd.Codigo
                        dgvDetalles("Concepto", i).Value = regProd.Nombre
                        ' A product in the TEXT family brings only its name and codes. For any
                        ' other family the amounts and VAT are filled too. Example: 3 units at
                        ' 12.50 give 37.50; with Dto 10 the next step takes off 3.75, leaving
                        ' 33.75, which FormatNum then receives.
                        If regProd.FNombre <> "TEXT" Then
                            dgvDetalles("Unidades", i).Value = regProd.Unidades
                            dgvDetalles("Precio", i).Value = regProd.Precio
                            dgvDetalles("Dto", i).Value = regProd.Dto
                            dgvDetalles("Importe", i).Value = 0
                            dgvDetalles("Iva_Id", i).Value = regProd.Iva_Id
                            dgvDetalles("Iva", i).Value = regProd.Iva
                            nU = ValCDbl(dgvDetalles("Unidades", i).Value)
                            nP = ValCDbl(dgvDetalles("Precio", i).Value)
                            nD = ValCDbl(dgvDetalles("Dto", i).Value)
                            nI = nU * nP
                            nI = FormatNum(nI, 2, True)
                            ' Dto is a percentage and is applied only when it is positive.
                            If nD > 0 Then
                                nI = nI - ((nI * nD) / 100)
                            End If
                            nI = FormatNum(nI, 2, True)
                            dgvDetalles("Importe", i).Value = nI
                        End If
                        ' The cursor moves to Unidades so the quantity can be typed next.
                        dgvDetalles.CurrentCell = dgvDetalles("Unidades", i)
                    End If
                End If

        End Select
        For Each Row As DataGridViewRow In dgvDetalles.Rows
            Row.Cells("LineaAlb").Value = Row.Index + 1
        Next
    End Sub
    ' ************************************************************************************************************************************
    '																						                MostrarDatos 
    ' ************************************************************************************************************************************
    Private Sub MostrarDatos()
        Dim sSql As String
        Dim iPos As Integer
        If TabControl1.SelectedIndex = 0 Then Exit Sub
        If dgvList.RowCount = 0 Then Exit Sub
        regCFra.CFra_Id = dgvList("CFra_Id", dgvList.CurrentCell.RowIndex).Value
        regCFra.Nombre = dgvList("Nombre", dgvList.CurrentCell.RowIndex).Value
        txtFicha.Text = regCFra.Nombre

        Try
            ' All joins are inner, so a line whose product, family or VAT id has no matching row
            ' is not loaded.
            sSql = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
            sSql = sSql & " FROM Iva INNER JOIN"
            sSql = sSql & " (CDFra INNER JOIN"
            sSql = sSql & " (Productos INNER JOIN Familias"
            sSql = sSql & " ON Productos.Fam_Id = Familias.Fam_Id)"
            sSql = sSql & " ON CDFra.Prod_Id = Productos.Prod_Id)"
            sSql = sSql & " ON Iva.Iva_Id = CDFra.Iva_Id"
            sSql = sSql & " WHERE CDFra.CFra_Id=" & regCFra.CFra_Id
            ' Lines arrive in stored Linea order, but the grid numbers them 1 to n by position,
            ' not by the stored value.
            sSql = sSql & " ORDER BY CDFra.Linea"
            daConceptos = New OleDb.OleDbDataAdapter(sSql, ConexionConBD)
            ' Both tables are removed first. FillSchema without a table name creates one called
            ' Table, and Conceptos would otherwise still hold the previous campaign's rows.
            If Not IsNothing(dsBase.Tables("Conceptos")) Then dsBase.Tables.Remove("Conceptos")
            If Not IsNothing(dsBase.Tables("Table")) Then dsBase.Tables.Remove("Table")
            daConceptos.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey
            daConceptos.FillSchema(dsBase, SchemaType.Source)
            daConceptos.Fill(dsBase, "Conceptos")
            ' Setting RowCount to the line count discards any extra grid rows. A campaign with no
            ' lines leaves the grid empty.
            dgvDetalles.RowCount = dsBase.Tables("Conceptos").Rows.Count
            iPos = -1
            For Each dsRow As DataRow In dsBase.Tables("Conceptos").Rows
                iPos = iPos + 1
                regCDFra.Linea = iPos + 1
                ' regCDFra receives a copy of each line before the grid cells are set from it.
                ' Family name, product code and VAT rate come straight from the joined row.
                regCDFra.Doc = ValString(dsRow("Doc"), 0, "")
                regCDFra.Fam_Id = dsRow("Fam_Id")
                regCDFra.Prod_Id = dsRow("Prod_Id")
                regCDFra.Concepto = dsRow("Concepto")
                regCDFra.Unidades = dsRow("Unidades")
                regCDFra.Precio = dsRow("Precio")
                regCDFra.Dto = dsRow("Dto")
                regCDFra.Importe = dsRow("Importe")
                regCDFra.Iva_Id = dsRow("Iva_Id")

                dgvDetalles("LineaAlb", iPos).Value = regCDFra.Linea
                dgvDetalles("Doc", iPos).Value = regCDFra.Doc
                dgvDetalles("Fam_Id", iPos).Value = regCDFra.Fam_Id
                dgvDetalles("Fam", iPos).Value = dsRow("Nombre")
                dgvDetalles("Prod_Id", iPos).Value = regCDFra.Prod_Id
                dgvDetalles("Codigo", iPos).Value = dsRow("Codigo")
                dgvDetalles("Concepto", iPos).Value = regCDFra.Concepto
                dgvDetalles("Unidades", iPos).Value = regCDFra.Unidades
                dgvDetalles("Precio", iPos).Value = regCDFra.Precio
                dgvDetalles("Dto", iPos).Value = regCDFra.Dto
                dgvDetalles("Importe", iPos).Value = regCDFra.Importe
                dgvDetalles("Iva_Id", iPos).Value = regCDFra.Iva_Id
                dgvDetalles("Iva", iPos).Value = dsRow("Iva")
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
        ' Dispose runs in its own Try, so a failure there is ignored and the load itself is
        ' unaffected.
        Try
            daConceptos.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ' ************************************************************************************************************************************
    '																					                        GuardarDatos 
    ' ************************************************************************************************************************************
    Private Sub GuardarDatos()
        Dim sSql As String
        Dim iPos, ii, iRows As Integer

        Dim fBase As DataRow
        Dim daComandos As OleDb.OleDbDataAdapter
        Dim cmdBuilder As OleDb.OleDbCommandBuilder

        Try
            If mFichaNew = True Then
                ' A blank name returns without saving and leaves mFichaNew set.
                If txtFicha.Text.Trim = "" Then Exit Sub
                fBase = dsBase.Tables("Campañas").NewRow
                regCFra.Nombre = txtFicha.Text
                fBase("Nombre") = regCFra.Nombre
                dsBase.Tables("Campañas").Rows.Add(fBase)
                daCampañas.Update(dsBase, "Campañas")
                ' The row added here keeps the table's own key, not the one the database gave it,
                ' so the list is read again rather than merged.
                dsBase.Tables("Campañas").Clear()
                daCampañas.Fill(dsBase, "Campañas")
                dgvList.CurrentCell = dgvList("Nombre", dgvList.RowCount - 1)
                mFichaNew = False
                fBase = Nothing
                txtFicha.ReadOnly = True
            Else
                'actualizar 
                If regCFra.CFra_Id = 0 Then Exit Sub

                sSql = "SELECT * FROM CDFra WHERE CFra_Id=" & regCFra.CFra_Id
                daComandos = New OleDb.OleDbDataAdapter(sSql, modSyroRex.ConexionConBD)
                cmdBuilder = New OleDb.OleDbCommandBuilder(daComandos)
                daComandos.UpdateCommand = cmdBuilder.GetUpdateCommand
                daComandos.InsertCommand = cmdBuilder.GetInsertCommand
                daComandos.DeleteCommand = cmdBuilder.GetDeleteCommand

                daComandos.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey
                ' The lines of a campaign saved before are dropped, so only this campaign's rows
                ' are reused.
                If Not IsNothing(dsBase.Tables("CDFra")) Then dsBase.Tables.Remove("CDFra")
                daComandos.FillSchema(dsBase, SchemaType.Source, "CDFra")
                daComandos.Fill(dsBase, "CDFra")

                ' Stored rows are reused by position, not matched by id: the first grid line
                ' overwrites the first stored row, and so on.
                iRows = dgvDetalles.RowCount
                ii = dsBase.Tables("CDFra").Rows.Count
                iPos = 0
                'validamos la grid y eliminamos las filas vacias si existen
                For s = iRows - 1 To 0 Step -1
                    If ValString(dgvDetalles("Concepto", s).Value, 0, "") = "" Then
                        dgvDetalles.Rows.RemoveAt(s)
                    End If
                Next
                ' Renumbering after the removal makes the saved Linea values consecutive from 1.
                For Each Row As DataGridViewRow In dgvDetalles.Rows
                    Row.Cells("LineaAlb").Value = Row.Index + 1
                Next

                iRows = dgvDetalles.RowCount

                For s = 0 To iRows - 1
                    ' While stored rows remain (iPos below ii), a stored row is overwritten. After
                    ' that, each further grid line becomes a new row. Example: with 5 stored rows
                    ' and 3 grid lines, rows 0 to 2 are overwritten and iPos ends at 3.
                    If iPos <= ii - 1 Then
                        fBase = dsBase.Tables("CDFra").Rows(iPos)
                        fBase("Linea") = dgvDetalles("LineaAlb", s).Value
                        fBase("Doc") = dgvDetalles("Doc", s).Value
                        fBase("Fam_Id") = dgvDetalles("Fam_Id", s).Value
                        fBase("Prod_Id") = dgvDetalles("Prod_Id", s).Value
                        fBase("Concepto") = dgvDetalles("Concepto", s).Value
                        fBase("Unidades") = ValCDbl(dgvDetalles("Unidades", s).Value)
                        fBase("Precio") = ValCDbl(dgvDetalles("Precio", s).Value)
                        fBase("Dto") = ValCDbl(dgvDetalles("Dto", s).Value)
                        fBase("Importe") = ValCDbl(dgvDetalles("Importe", s).Value)
                        ' A line without a VAT id gets the default id from regIvadef.
                        If ValCDbl(dgvDetalles("Iva_Id", s).Value) = 0 Then
                            fBase("Iva_Id") = regIvadef.Iva_Id
                        Else
                            fBase("Iva_Id") = ValCDbl(dgvDetalles("Iva_Id", s).Value)
                        End If
                        fBase("CFra_Id") = regCFra.CFra_Id
                        ' Each row is sent to the database as soon as it is filled, one Update per
                        ' line.
                        daComandos.Update(dsBase, "CDFra")
                        dsBase.Tables("CDFra").AcceptChanges()
                        fBase = Nothing
                        iPos = iPos + 1
                    Else
                        fBase = dsBase.Tables("CDFra").NewRow()
                        fBase("Linea") = dgvDetalles("LineaAlb", s).Value
                        fBase("Doc") = dgvDetalles("Doc", s).Value
                        fBase("Fam_Id") = dgvDetalles("Fam_Id", s).Value
                        fBase("Prod_Id") = dgvDetalles("Prod_Id", s).Value
                        fBase("Concepto") = dgvDetalles("Concepto", s).Value
                        fBase("Unidades") = ValCDbl(dgvDetalles("Unidades", s).Value)
                        fBase("Precio") = ValCDbl(dgvDetalles("Precio", s).Value)
                        fBase("Dto") = ValCDbl(dgvDetalles("Dto", s).Value)
                        fBase("Importe") = ValCDbl(dgvDetalles("Importe", s).Value)
                        If ValCDbl(dgvDetalles("Iva_Id", s).Value) = 0 Then
                            fBase("Iva_Id") = regIvadef.Iva_Id
                        Else
                            fBase("Iva_Id") = ValCDbl(dgvDetalles("Iva_Id", s).Value)
                        End If
                        fBase("CFra_Id") = regCFra.CFra_Id
                        dsBase.Tables("CDFra").Rows.Add(fBase)
                        daComandos.Update(dsBase, "CDFra")
                        dsBase.Tables("CDFra").AcceptChanges()
                        fBase = Nothing
                        iPos = iPos + 1
                    End If
                Next
                'aqui comprobamos si la columna de datos tiene mas lineas que la grid
                If iPos < ii Then
                    For s = iPos + 1 To ii
                        dsBase.Tables("CDFra").Rows(s - 1).Delete()
                    Next
                End If
                daComandos.Update(dsBase, "CDFra")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
        ' Disposal has its own Try. On the insert path the adapter and builder were never created,
        ' and any error raised here is ignored.
        Try
            daComandos.Dispose()
            cmdBuilder.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ' ************************************************************************************************************************************
    '																						                EliminarDatos 
    ' ************************************************************************************************************************************
    Private Sub EliminarDatos()
        Dim sSql As String
        Dim oComand As OleDb.OleDbCommand
        ' Eliminar only acts while the campaign list has a current row.
        If dgvList.CurrentCell Is Nothing Then Exit Sub
        Try
            regCFra.CFra_Id = dgvList("CFra_Id", dgvList.CurrentCell.RowIndex).Value
            sSql = "DELETE * FROM CDFra WHERE CFra_Id = " & regCFra.CFra_Id
            oComand = New OleDb.OleDbCommand(sSql, modSyroRex.ConexionConBD)
            ' ExecuteNonQuery needs an open connection, unlike the adapters, which open and close
            ' it themselves. The connection is left open afterwards.
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If
            oComand.ExecuteNonQuery()
            ' The grid row index addresses the Campañas table directly because the list is never
            ' sorted or filtered.
            dsBase.Tables("Campañas").Rows(dgvList.CurrentCell.RowIndex()).Delete()
            daCampañas.Update(dsBase, "Campañas")                       'Actualizamos la tabla principal
            ' Fill without Clear refreshes rows by primary key, so the table keeps a single copy
            ' of each campaign.
            daCampañas.Fill(dsBase, "Campañas")
            dgvList.Rows(dgvList.CurrentCell.RowIndex()).Selected = True
            ' MostrarDatos reloads regCFra and the lines from whichever row is now current.
            MostrarDatos()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
        End Try
    End Sub
    ' ************************************************************************************************************************************
    '																					        dgvDetalles_CellBeginEdit
    ' ************************************************************************************************************************************
    '                                          
    Private Sub dgvDetalles_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit
        Dim bNum As Boolean
        Dim nData As Double
        Dim sData As String

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                bNum = True
            Case Else
                bNum = False
        End Select
        If bNum = True Then
            ' Cancelling here keeps Unidades, Precio and Dto off lines that have no family yet or
            ' whose family is TEXT.
            If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Or Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        'aqui compruebo si falta una nueva fila
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("LineaAlb").Value = dgvDetalles.RowCount
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Doc").Value = "T"
        End If

        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                bNum = True
            Case Else
                bNum = False
        End Select
        If bNum = True Then
            ' For example, a value shown as 1,234.50 after CellEndEdit is handed to the editor as
            ' 1234.50, without the group separator the key filter never produces.
            If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                'modificado para formatear los datos antes de editar
                nData = Convert.ToDouble(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                sData = Format(nData, "###0.00")
                dgvDetalles(e.ColumnIndex, e.RowIndex).Value = sData
            End If
        End If
    End Sub
    ' ************************************************************************************************************************************
    '																					        dgvDetalles_CellEndEdit
    ' ************************************************************************************************************************************
    '                                         
    Private Sub dgvDetalles_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit
        Dim iPos As Integer
        Dim nU, nP, nD, nI As Double
        Dim sData As String
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Concepto"
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    ' A line already in the TEXT family has its family set from regFamdef and its
                    ' amounts emptied. Its VAT id is set to the default so the line can be saved.
                    If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Then
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value, 0, "") = "" Then
                            dgvDetalles("Doc", e.RowIndex).Value = "T"
                        End If
                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = regIvadef.Iva_Id
                        dgvDetalles("Iva", e.RowIndex).Value = ""
                    ElseIf Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value, 0, "") = "" Then
                            dgvDetalles("Doc", e.RowIndex).Value = "T"
                        End If
                        dgvDetalles("Prod_Id", e.RowIndex).Value = 1
                        dgvDetalles("Codigo", e.RowIndex).Value = "TXT000000"
                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = regIvadef.Iva_Id
                        dgvDetalles("Iva", e.RowIndex).Value = ""
                    End If
                End If
            Case "Unidades", "Precio", "Dto"
                ' The edited value is rewritten as a grouped string, so 1234.5 becomes 1,234.50.
                ' Importe is then recomputed for the current row from all three cells, so clearing
                ' Dto removes the discount.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    nU = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    sData = nU.ToString("#,##0.00")
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = sData
                End If
                iPos = dgvDetalles.CurrentRow.Index
                nU = ValCDbl(dgvDetalles("Unidades", iPos).Value)
                nP = ValCDbl(dgvDetalles("Precio", iPos).Value)
                nD = ValCDbl(dgvDetalles("Dto", iPos).Value)
                nI = nU * nP
                nI = FormatNum(nI, 2, True)
                If nD > 0 Then
                    nI = nI - ((nI * nD) / 100)
                End If
                nI = FormatNum(nI, 2, True)
                dgvDetalles("Importe", iPos).Value = nI

        End Select
    End Sub
    ' ************************************************************************************************************************************
    '																					            dgvDetalles_KeyDown
    ' ************************************************************************************************************************************
    '                       Este mñetodo es para eliminar el contenido de la celda al pulsar la tecla Delete del teclado
    '                                           y el F3 para buscadores
    Private Sub dgvDetalles_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvDetalles.KeyDown
        Dim iPos As Integer
        Dim nU, nP, nD, nI As Double
        ' F3 opens the same VAT or product picker as the Listado Productos toolbar button,
        ' depending on the current column, and like it marks the record as changed.
        If e.KeyCode = Keys.F3 Then
            mFichaChange = True
            If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                If ValCDbl(dgvDetalles("Prod_Id", dgvDetalles.CurrentRow.Index).Value) > 1 Then
                    frmFraFichaIVA.Tag = "Salir"
                    frmFraFichaIVA.ShowDialog()
                    If SelectItem = True Then
                        iPos = dgvDetalles.CurrentRow.Index
                        dgvDetalles("Iva_Id", iPos).Value = regIva.Iva_Id
                        dgvDetalles("Iva", iPos).Value = regIva.Iva
                    End If
                End If
            Else
                frmFraFichaProductos.Tag = "Salir"
                frmFraFichaProductos.ShowDialog()
                If SelectItem = True Then
                    iPos = dgvDetalles.CurrentRow.Index
                    ' Unlike the toolbar path, LineaAlb is set to iPos + 1 here, because no
                    ' renumbering loop follows.
                    dgvDetalles("LineaAlb", iPos).Value = iPos + 1
                    dgvDetalles("Doc", iPos).Value = "T"
                    dgvDetalles("Fam_Id", iPos).Value = regProd.Fam_Id
                    dgvDetalles("Fam", iPos).Value = regProd.FNombre
                    dgvDetalles("Prod_Id", iPos).Value = regProd.Prod_Id
                    dgvDetalles("Codigo", iPos).Value = regProd.Codigo
                    dgvDetalles("Concepto", iPos).Value = regProd.Nombre
                    If regProd.FNombre <> "TEXT" Then
                        dgvDetalles("Unidades", iPos).Value = regProd.Unidades
                        dgvDetalles("Precio", iPos).Value = regProd.Precio
                        dgvDetalles("Dto", iPos).Value = regProd.Dto
                        dgvDetalles("Importe", iPos).Value = 0
                        dgvDetalles("Iva_Id", iPos).Value = regProd.Iva_Id
                        dgvDetalles("Iva", iPos).Value = regProd.Iva
                        ' Importe is worked out as in the Listado Productos toolbar button.
                        nU = ValCDbl(dgvDetalles("Unidades", iPos).Value)
                        nP = ValCDbl(dgvDetalles("Precio", iPos).Value)
                        nD = ValCDbl(dgvDetalles("Dto", iPos).Value)
                        nI = nU * nP
                        nI = FormatNum(nI, 2, True)
                        If nD > 0 Then
                            nI = nI - ((nI * nD) / 100)
                        End If
                        nI = FormatNum(nI, 2, True)
                        dgvDetalles("Importe", iPos).Value = nI
                    End If
                    dgvDetalles.CurrentCell = dgvDetalles("Unidades", iPos)
                End If
            End If
        End If
        If e.KeyCode = Keys.Delete Then           'Pulso tecla SUPRIMIR del teclado
            ' The value is set directly, so Delete also empties read-only columns such as Fam,
            ' Codigo and Importe, and no CellEndEdit runs for it.
            dgvDetalles.CurrentCell.Value = ""
            mFichaChange = True
        End If
    End Sub
    ' ************************************************************************************************************************************
    '																					            dgvDetalles_EditingControlShowing
    ' ************************************************************************************************************************************
    '                     Este método es para controlar los EditingControlShowing, metemos en un rgumento una varibale

    'Nos conseguimosel control por el cual qwuerámos controlar las teclas 
    Private Sub dgvDetalles_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvDetalles.EditingControlShowing
        currentEditor = e.Control

        'mnadamos en un argumento la currentEditor (el control yaobtenido) y los metodos para añadir y quitar teclas
        AddHandler currentEditor.KeyPress, AddressOf currentEditor_KeyPress
        AddHandler currentEditor.Leave, AddressOf EliminarHandlers
    End Sub
    '																					                    KeyPressEvent
    '                                          Este método es para controlar el origen de las telcas en cada opción
    ' ************************************************************************************************************************************
    Private Sub currentEditor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim sChar As String

        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            Exit Sub
        End If
        Select Case dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name
            ' In Doc any key ends the edit at once. On TEXT-family lines A, F or T is stored
            ' upper-case; on other lines any of these becomes T. Other keys keep the old value.
            Case "Doc"
                sChar = "AaFfTt"
                If sChar.IndexOf(e.KeyChar) >= 0 Then
                    If dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value = "TEXT" Then
                        currentEditor.Text = e.KeyChar.ToString().ToUpper
                    Else
                        currentEditor.Text = "T"
                    End If
                End If
                e.Handled = True
                dgvDetalles.EndEdit()
            Case "Concepto"
                ' Concepto stops accepting characters at 50. Backspace still works because it
                ' returns earlier.
                If currentEditor.Text.Length >= 50 Then
                    e.Handled = True
                End If
            Case "Unidades", "Precio", "Dto", "Importe"
                ' Space toggles the cell between empty and 0: text starting with 0, such as 0.50,
                ' is cleared, and anything else, 12 included, becomes 0.
                If e.KeyChar = Convert.ToChar(Keys.Space) Then
                    If currentEditor.Text.StartsWith("0") = True Then
                        currentEditor.Text = ""
                    Else
                        currentEditor.Text = "0"
                    End If
                    e.Handled = True
                    Exit Sub
                End If
                ' Only digits and separators get through. A comma is turned into a point and a
                ' second point is refused, so typing 12,5,3 gives 12.53.
                sChar = "1234567890.,"
                If sChar.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If
                If e.KeyChar = "," Or e.KeyChar = "." Then
                    e.KeyChar = "."
                    If currentEditor.Text.IndexOf(e.KeyChar) >= 0 Then
                        e.Handled = True
                    End If
                End If
        End Select
    End Sub
    '																    MODULO PARA PODER DESCONECTAR EVENTOS DE LOS CONTROLES
    Private Sub EliminarHandlers(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler DirectCast(sender, Control).KeyPress, AddressOf currentEditor_KeyPress
        RemoveHandler DirectCast(sender, Control).Leave, AddressOf EliminarHandlers
    End Sub
    '																			    TOOL STRIP BOTONES DE LA FICHA

    'btnDocNinguno.Click
    '====================
    Private Sub btnDocNinguno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocNinguno.Click
        If dgvList.RowCount > 0 Then
            dgvList("Doc", dgvList.CurrentRow.Index).Value = Nothing
            dgvList.Focus()
            btnDocNinguno.Focus()
        End If
    End Sub
    'btnDocAlbaran.Click
    '===================
    Private Sub btnDocAlbaran_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDocAlbaran.Click
        If dgvList.RowCount > 0 Then
            dgvList("Doc", dgvList.CurrentRow.Index).Value = "A"
            dgvList.Focus()
            btnDocAlbaran.Focus()
        End If
    End Sub
    'btnDocFactura.Click
    '===================
    Private Sub btnDocFactura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocFactura.Click
        If dgvList.RowCount > 0 Then
            dgvList("Doc", dgvList.CurrentRow.Index).Value = "F"
            dgvList.Focus()
            btnDocFactura.Focus()
        End If
    End Sub
    'btnDocAlbFra.Click
    '==================
    Private Sub btnDocAlbFra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDocAlbFra.Click
        If dgvList.RowCount > 0 Then
            dgvList("Doc", dgvList.CurrentRow.Index).Value = "T"
            dgvList.Focus()
            btnDocAlbFra.Focus()
        End If
    End Sub
    'btnDocBorrar.Click
    '==================
    Private Sub btnDocBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocBorrar.Click
        For Each DRow As DataRow In dsBase.Tables("Campañas").Rows
            DRow("Doc") = Nothing
        Next
    End Sub
    'dgvList.RowEnter
    '==================
    Private Sub dgvList_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvList.RowEnter
        txtFicha.Text = ValString(dgvList("Nombre", e.RowIndex).Value, 0, "")
    End Sub
    'txtFicha.LostFocus
    '==================
    Private Sub txtFicha_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFicha.LostFocus
        mFichaNew = False
        txtFicha.ReadOnly = True
        MostrarDatos()
    End Sub
End Class
