' Edits the invoice detail grid dgvDetalles from a toolbar, choosing the action by the clicked
' item's caption. Actions add, insert, clear, remove or reorder rows, fill a row from a product or
' VAT picker dialog, or append lines read from stored campaigns through OleDb. After each modal
' dialog closes, the code reads the shared SelectItem flag and the records regProd, regIva,
' regIvadef or regCFra. Rows whose Alb_Id is nonzero are left alone by the clear, remove and
' picker actions. Whatever the action, the tail of the handler renumbers every line and marks the
' form as changed.
Imports System.Data.OleDb
Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cases match on the item's Text, so an item whose caption is not one of these literals runs
    ''' only the renumbering and change marking at the end.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Select Case e.ClickedItem.Text
            Case "Añadir Fila"
                dgvDetalles.Rows.Add()
                ' The new row is appended at the bottom and the cursor jumps there in the same
                ' column, which requires a current cell to exist already.
                dgvDetalles.CurrentCell = dgvDetalles.Item(dgvDetalles.CurrentCell.ColumnIndex, dgvDetalles.Rows.Count - 1)
            Case "Insertar Fila"
                If IsNothing(dgvDetalles.CurrentCell) Then
                    ' With no current cell there is no column to keep, so the cursor goes to the
                    ' new row's first column.
                    dgvDetalles.Rows.Add()
                    dgvDetalles.CurrentCell = dgvDetalles.Item("LineaFra", dgvDetalles.Rows.Count - 1)
                Else
                    Dim row As Integer = dgvDetalles.CurrentRow.Index
                    ' Insert puts one blank row at the current index and pushes the current row
                    ' down, so with the cursor on row 3 the blank row becomes row 3 and the old
                    ' row becomes row 4. The cursor then stays on the blank row.
                    dgvDetalles.Rows.Insert(row, 1)
                    dgvDetalles.CurrentCell = dgvDetalles.Item(dgvDetalles.CurrentCell.ColumnIndex, row)
                End If
            Case "Borrar Fila"
                ' Only rows with Alb_Id of 0 are cleared. LineaFra and Doc are kept so the row
                ' keeps its number and document mark, and every other cell is set to an empty
                ' string rather than removed.
                If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentRow.Index).Value) = 0 Then
                    For Each celda As DataGridViewCell In dgvDetalles.Rows(dgvDetalles.CurrentRow.Index).Cells
                        If dgvDetalles.Columns(celda.ColumnIndex).Name <> "LineaFra" And dgvDetalles.Columns(celda.ColumnIndex).Name <> "Doc" Then
                            celda.Value = ""
                        End If
                    Next
                    Recalcular()
                End If
            Case "Borrar Todo"
                ' Same clearing rule applied to every row, with Recalcular called once per cleared
                ' row. Rows with a nonzero Alb_Id keep all their values.
                For Each fila As DataGridViewRow In dgvDetalles.Rows
                    If ValCDbl(dgvDetalles("Alb_Id", fila.Index).Value) = 0 Then
                        For Each celda As DataGridViewCell In dgvDetalles.Rows(fila.Index).Cells
                            If dgvDetalles.Columns(celda.ColumnIndex).Name <> "LineaFra" And dgvDetalles.Columns(celda.ColumnIndex).Name <> "Doc" Then
                                celda.Value = ""
                            End If
                        Next
                        Recalcular()
                    End If
                Next

            Case "Eliminar Fila"
                ' Removal needs a zero Alb_Id and more than one row, so the grid never drops to
                ' zero rows through this action. The renumbering loop at the end closes the gap
                ' left in LineaFra.
                If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentCell.RowIndex).Value) = 0 Then
                    If dgvDetalles.Rows.Count > 1 Then
                        dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
                        Recalcular()
                    End If
                End If
            Case "Mover Arriba"
                ' Moving swaps every cell value with the row above, one column at a time through
                ' Aux, including Alb_Id and LineaFra. The cursor follows the moved row. Unlike the
                ' clearing actions, Alb_Id is not checked here, and Recalcular is not called.
                If dgvDetalles.CurrentRow.Index > 0 Then
                    Dim row As Integer = dgvDetalles.CurrentRow.Index
                    Dim col As Integer = dgvDetalles.CurrentCell.ColumnIndex
                    Dim Aux As Object
                    For i As Integer = 0 To dgvDetalles.Columns.Count - 1
                        Aux = dgvDetalles(i, row).Value
                        dgvDetalles(i, row).Value = dgvDetalles(i, row - 1).Value
                        dgvDetalles(i, row - 1).Value = Aux
                    Next
                    dgvDetalles.CurrentCell = dgvDetalles.Item(col, row - 1)
                End If
            Case "Mover Abajo"
                ' Mirror of Mover Arriba. The bound RowCount - 1 stops the last row from swapping
                ' with a row that does not exist.
                If dgvDetalles.CurrentRow.Index < dgvDetalles.RowCount - 1 Then
                    Dim row As Integer = dgvDetalles.CurrentRow.Index
                    Dim col As Integer = dgvDetalles.CurrentCell.ColumnIndex
                    Dim Aux As Object
                    For i As Integer = 0 To dgvDetalles.Columns.Count - 1
                        Aux = dgvDetalles(i, row).Value
                        dgvDetalles(i, row).Value = dgvDetalles(i, row + 1).Value
                        dgvDetalles(i, row + 1).Value = Aux
                    Next
                    dgvDetalles.CurrentCell = dgvDetalles.Item(col, row + 1)
                End If
            Case "Listado Productos"
                ' Any Alb_Id above zero blocks both pickers for this row.
                If ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentRow.Index).Value) > 0 Then Exit Sub
                ' With the cursor in the Iva column, only the VAT picker opens, and only for rows
                ' whose Fam is not "TEXT". Any other column opens the product picker.
                If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                    If ValString(dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value, 0, "TEXT") <> "TEXT" Then
                        My.Forms.frmFraFichaIVA.Tag = "Salir"
                        My.Forms.frmFraFichaIVA.ShowDialog()
                        If SelectItem = True Then
                            Dim row As Integer = dgvDetalles.CurrentRow.Index
                            ' When mregFra.RIva_Id is 3, the default record regIvadef replaces
                            ' whatever was picked. The same check appears in every place that
                            ' writes Iva_Id and Iva.
                            If mregFra.RIva_Id = 3 Then
                                dgvDetalles("Iva_Id", row).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", row).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", row).Value = regIva.Iva_Id
                                dgvDetalles("Iva", row).Value = regIva.Iva
                            End If
                            Recalcular()
                        End If
                    End If
                Else
                    My.Forms.frmFraFichaProductos.Tag = "Salir"
                    My.Forms.frmFraFichaProductos.ShowDialog()
                    If SelectItem = True Then
                        Dim row As Integer = dgvDetalles.CurrentRow.Index
                        ' LineaFra gets the zero-based index here, but the loop at the end
                        ' overwrites it with index + 1.
                        dgvDetalles("LineaFra", row).Value = row
                        dgvDetalles("Doc", row).Value = "T"
                        dgvDetalles("Fam_Id", row).Value = regProd.Fam_Id
                        dgvDetalles("Fam", row).Value = regProd.FNombre
                        dgvDetalles("Prod_Id", row).Value = regProd.Prod_Id
                        dgvDetalles("Codigo", row).Value = regProd.Codigo
                        dgvDetalles("Concepto", row).Value = regProd.Nombre
                        ' Text-only products fill just the description fields, and clear the
                        ' units, price, discount, amount and tax.
                        If regProd.FNombre <> "TEXT" Then
                            dgvDetalles("Unidades", row).Value = regProd.Unidades
                            dgvDetalles("Precio", row).Value = regProd.Precio
                            dgvDetalles("Dto", row).Value = regProd.Dto
                            ' Importe is first reset to 0 and then replaced by the amount computed
                            ' just below from the cells, not copied from the product.
                            dgvDetalles("Importe", row).Value = 0
                            If mregFra.RIva_Id = 3 Then
                                dgvDetalles("Iva_Id", row).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", row).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", row).Value = regProd.Iva_Id
                                dgvDetalles("Iva", row).Value = regProd.Iva
                            End If
                            ' The values are read back from the grid cells rather than from
                            ' regProd, so the amount uses whatever ValCDbl makes of what was just
                            ' written.
                            Dim unid As Double = ValCDbl(dgvDetalles("Unidades", row).Value)
                            Dim precio As Double = ValCDbl(dgvDetalles("Precio", row).Value)
                            Dim dto As Double = ValCDbl(dgvDetalles("Dto", row).Value)
                            Dim impor As Double
                            ' Gross amount is units times price, passed through FormatNum with 2
                            ' decimals. The discount percentage is taken from that and the result
                            ' goes through FormatNum again. Example: 3 units at 12.5 give 37.5,
                            ' and a Dto of 10 gives 37.5 - 3.75 = 33.75. A Dto of 0 or less leaves
                            ' the gross amount unchanged.
                            impor = unid * precio
                            impor = FormatNum(impor, 2, True)
                            If dto > 0 Then impor = impor - (impor * dto / 100)
                            impor = FormatNum(impor, 2, True)
                            dgvDetalles("Importe", row).Value = impor
                            Recalcular()
                        Else
                            ' For "TEXT" products, the grid's end-of-edit handler is called
                            ' directly with event args pointing at the Concepto cell, so the same
                            ' logic runs as if the user had finished typing there.
                            dgvDetalles_CellEndEdit(dgvDetalles, New DataGridViewCellEventArgs(dgvDetalles.Columns("Concepto").Index, row))
                            Recalcular()
                        End If
                        ' The cursor lands on Unidades for both product kinds.
                        dgvDetalles.CurrentCell = dgvDetalles("Unidades", row)
                    End If
                End If
            Case "Listado de Campañas"
                ' Listado selects which list the shared listing form shows. After a choice,
                ' SelectItem is reset at once, and the selected campaign is read from
                ' regCFra.CFra_Id.
                My.Forms.frmFraListados.Listado = "Campañas"
                My.Forms.frmFraListados.ShowDialog()
                If SelectItem = True Then
                    SelectItem = False

                    Dim daCFra As OleDbDataAdapter
                    Dim dsCFra As New DataSet()
                    Dim strSQL As String

                    ' Inner joins keep only campaign lines whose product, family and VAT rows all
                    ' exist. Lines here are ordered by CDFra.Linea, while Añadir Campañas Activas
                    ' orders by CDFra_Id.
                    strSQL = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre," & _
                        "Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades," & _
                        "CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                    strSQL = strSQL & " FROM Iva INNER JOIN"
                    strSQL = strSQL & " (CDFra INNER JOIN"
                    strSQL = strSQL & " (Productos INNER JOIN Familias"
                    strSQL = strSQL & " ON Productos.Fam_Id = Familias.Fam_Id)"
                    strSQL = strSQL & " ON CDFra.Prod_Id = Productos.Prod_Id)"
                    strSQL = strSQL & " ON Iva.Iva_Id = CDFra.Iva_Id"
                    strSQL = strSQL & " WHERE CDFra.CFra_Id=?"
                    strSQL = strSQL & " ORDER BY CDFra.Linea"


                    daCFra = New OleDb.OleDbDataAdapter(strSQL, ConexionConBD)
                    ' OleDb binds "?" parameters by position, not by name, so this single Add
                    ' supplies the one placeholder in the WHERE clause.
                    daCFra.SelectCommand.Parameters.Add("?", OleDbType.Integer).Value = regCFra.CFra_Id
                    ' AddWithKey together with FillSchema loads the primary key information before
                    ' the rows are filled.
                    daCFra.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    daCFra.FillSchema(dsCFra, SchemaType.Source)
                    daCFra.Fill(dsCFra, "DetCampañas")
                    For Each registro As DataRow In dsCFra.Tables("DetCampañas").Rows
                        dgvDetalles.Rows.Add()
                        Dim row As Integer = dgvDetalles.RowCount - 1
                        ' Campaign lines are always appended after existing rows and marked Doc
                        ' "F". Each is numbered row + 1, the same value the final renumbering
                        ' gives.
                        dgvDetalles("LineaFra", row).Value = row + 1
                        dgvDetalles("Doc", row).Value = "F"
                        dgvDetalles("Fam_Id", row).Value = registro("Fam_Id")
                        dgvDetalles("Fam", row).Value = registro("Nombre")
                        dgvDetalles("Prod_Id", row).Value = registro("Prod_Id")
                        dgvDetalles("Codigo", row).Value = registro("Codigo")
                        dgvDetalles("Concepto", row).Value = registro("Concepto")
                        ' Lines of the "TEXT" family copy only the descriptive cells. Units,
                        ' price, discount, amount and VAT stay blank, and Recalcular is skipped
                        ' for them.
                        If registro("Nombre") <> "TEXT" Then
                            dgvDetalles("Unidades", row).Value = registro("Unidades")
                            dgvDetalles("Precio", row).Value = registro("Precio")
                            dgvDetalles("Dto", row).Value = registro("Dto")
                            dgvDetalles("Importe", row).Value = registro("Importe")
                            ' The stored Importe is copied as is, not recomputed from units, price
                            ' and discount as the product picker does.
                            If mregFra.RIva_Id = 3 Then
                                dgvDetalles("Iva_Id", row).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", row).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", row).Value = registro("Iva_Id")
                                dgvDetalles("Iva", row).Value = registro("Iva")
                            End If

                            Recalcular()
                        End If
                    Next
                    ' The tables are cleared and the references dropped once all lines are copied
                    ' to the grid.
                    dsCFra.Tables.Clear()
                    dsCFra = Nothing
                    daCFra = Nothing
                End If
            Case "Añadir Campañas Activas"
                Dim dsCFra As New DataSet()
                Dim strSQL As String
                Dim daDCFra As OleDbDataAdapter

                ' Every CFra row is read. The filter below keeps only campaigns whose Doc is "F"
                ' or "T", and those are the only ones whose lines are appended.
                strSQL = "SELECT * FROM CFra"
                Dim daCFra As New OleDb.OleDbDataAdapter(strSQL, ConexionConBD)
                daCFra.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daCFra.FillSchema(dsCFra, SchemaType.Source, "CFra")
                daCFra.Fill(dsCFra, "Campañas")

                ' The loop variable regCFra is a local DataRow that shadows the form-level regCFra
                ' used in Listado de Campañas.
                For Each regCFra As DataRow In dsCFra.Tables("Campañas").Rows
                    If ValString(regCFra("Doc"), 0, "") = "F" Or ValString(regCFra("Doc"), 0, "") = "T" Then
                        strSQL = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre," & _
                            "Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades," & _
                            "CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                        strSQL = strSQL & " FROM Iva INNER JOIN"
                        strSQL = strSQL & " (CDFra INNER JOIN"
                        strSQL = strSQL & " (Productos INNER JOIN Familias"
                        strSQL = strSQL & " ON Productos.Fam_Id = Familias.Fam_Id)"
                        strSQL = strSQL & " ON CDFra.Prod_Id = Productos.Prod_Id)"
                        strSQL = strSQL & " ON Iva.Iva_Id = CDFra.Iva_Id"
                        strSQL = strSQL & " WHERE CDFra.CFra_Id=?"
                        strSQL = strSQL & " ORDER BY CDFra.CDFra_Id"
                        daDCFra = New OleDb.OleDbDataAdapter(strSQL, ConexionConBD)
                        daDCFra.SelectCommand.Parameters.Add("?", OleDbType.Integer).Value = regCFra("CFra_Id")
                        daDCFra.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        daDCFra.FillSchema(dsCFra, SchemaType.Source)
                        ' The previous campaign's detail table is removed before each Fill.
                        ' Otherwise Fill would add to the existing table, and the inner loop would
                        ' append the earlier campaigns' lines again.
                        If Not (IsNothing(dsCFra.Tables("DetCampañas"))) Then dsCFra.Tables.Remove("DetCampañas")
                        daDCFra.Fill(dsCFra, "DetCampañas")
                        For Each reg As DataRow In dsCFra.Tables("DetCampañas").Rows
                            dgvDetalles.Rows.Add()
                            Dim row As Integer = dgvDetalles.RowCount - 1
                            dgvDetalles("LineaFra", row).Value = row + 1
                            ' Lines from every active campaign are marked Doc "F" and appended in
                            ' campaign order, then by CDFra_Id.
                            dgvDetalles("Doc", row).Value = "F"
                            dgvDetalles("Fam_Id", row).Value = reg("Fam_Id")
                            dgvDetalles("Fam", row).Value = reg("Nombre")
                            dgvDetalles("Prod_Id", row).Value = reg("Prod_Id")
                            dgvDetalles("Codigo", row).Value = reg("Codigo")
                            dgvDetalles("Concepto", row).Value = reg("Concepto")
                            If reg("Nombre") <> "TEXT" Then
                                dgvDetalles("Unidades", row).Value = reg("Unidades")
                                dgvDetalles("Precio", row).Value = reg("Precio")
                                dgvDetalles("Dto", row).Value = reg("Dto")
                                dgvDetalles("Importe", row).Value = reg("Importe")
                                If mregFra.RIva_Id = 3 Then
                                    dgvDetalles("Iva_Id", row).Value = regIvadef.Iva_Id
                                    dgvDetalles("Iva", row).Value = regIvadef.Iva
                                Else
                                    dgvDetalles("Iva_Id", row).Value = reg("Iva_Id")
                                    dgvDetalles("Iva", row).Value = reg("Iva")
                                End If
                            End If
                        Next
                    End If
                Next
                ' Recalcular runs once after all active campaigns are added, rather than once per
                ' line.
                Recalcular()
                dsCFra.Tables.Clear()
                dsCFra = Nothing
                daCFra = Nothing
                daDCFra = Nothing
        End Select

        For Each fila As DataGridViewRow In dgvDetalles.Rows
            fila.Cells("LineaFra").Value = fila.Index + 1
            If ValString(fila.Cells("Doc").Value, 0, "") = "" Then fila.Cells("Doc").Value = "T"
        Next
        ' mFichaChange becomes True on every click, even when the action changed nothing.
        mFichaChange = True
        dgvDetalles.Focus()
    End Sub

End Class
