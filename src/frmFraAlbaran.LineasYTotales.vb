' Edits the detail lines of a delivery-note invoice form and keeps its totals, per-rate IVA
' breakdown and due-date schedule in step with the grid. ToolStrip2_ItemClicked changes the
' dgvDetalles rows, either by hand or by copying lines from the product, IVA and campaign tables
' through OleDb, and then calls Recalcular. Recalcular rebuilds the form-level totals tBase, tIva
' and tImporte and the LIva accumulators from every row's Importe and Iva_Id. It then redraws
' dgvIvas and dgvVtos. Every toolbar action ends by renumbering LineaAlb and setting mFichaChange,
' so the record is marked as modified.
Imports System.Data.OleDb

Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

#Region "menu del toolstrip"
    ''' <summary>
    ''' Branches on the button's visible text, so renaming a toolbar item silently disables its
    ''' case. The renumbering loop after the Select runs for every click, including items not listed
    ''' here.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Select Case e.ClickedItem.Text
            Case "Añadir Fila"

                ' Appends a row and moves the cursor to it while keeping the current column; this
                ' reads CurrentCell, so it expects a cell to be selected.
                dgvDetalles.Rows.Add()
                dgvDetalles.CurrentCell = dgvDetalles(dgvDetalles.CurrentCell.ColumnIndex, dgvDetalles.Rows.Count - 1)

            Case "Insertar Fila"

                If IsNothing(dgvDetalles.CurrentCell) Then
                    ' With no current cell there is no column to keep, so the cursor goes to the
                    ' new row's first column.
                    dgvDetalles.Rows.Add()
                    dgvDetalles.CurrentCell = dgvDetalles("LineaAlb", dgvDetalles.Rows.Count - 1)
                Else
                    Dim fila As Integer = dgvDetalles.CurrentRow.Index
                    ' Inserts one empty row at the current position, pushing the current row down;
                    ' the cursor stays in the same column on the new row.
                    dgvDetalles.Rows.Insert(fila, 1)
                    dgvDetalles.CurrentCell = dgvDetalles(dgvDetalles.CurrentCell.ColumnIndex, fila)
                End If

            Case "Borrar Fila"
                ' Blanks the current row's cells but keeps the row itself and its LineaAlb and Doc
                ' values, unlike "Eliminar Fila", which removes the row.
                For Each celda As DataGridViewCell In dgvDetalles.Rows(dgvDetalles.CurrentRow.Index).Cells
                    If Not dgvDetalles.Columns(celda.ColumnIndex).Name = "LineaAlb" And Not dgvDetalles.Columns(celda.ColumnIndex).Name = "Doc" Then
                        celda.Value = ""
                    End If
                Next
                Recalcular()

            Case "Borrar Todo"
                ' Resets the grid to ten empty lines; Recalcular runs before numbering, so with no
                ' Importe values every total comes out zero.
                dgvDetalles.Rows.Clear()
                dgvDetalles.RowCount = 10
                Recalcular()
                For Each fila As DataGridViewRow In dgvDetalles.Rows
                    fila.Cells("LineaAlb").Value = fila.Index + 1
                    fila.Cells("Doc").Value = "T"
                Next

            Case "Eliminar Fila"
                ' At least one row is always kept, so the grid never becomes empty through this
                ' action.
                If dgvDetalles.Rows.Count > 1 Then
                    dgvDetalles.Rows.Remove(dgvDetalles.CurrentRow)
                    Recalcular()
                End If

            Case "Mover Arriba"
                If dgvDetalles.CurrentRow.Index > 0 Then
                    Dim fila As Integer = dgvDetalles.CurrentRow.Index
                    Dim columna As Integer = dgvDetalles.CurrentCell.ColumnIndex
                    Dim aux As Object
                    ' Moves the row by swapping the values of every column with the row above,
                    ' LineaAlb included; the loop after the Select then restores sequential
                    ' numbering.
                    For i As Integer = 0 To dgvDetalles.Columns.Count - 1
                        aux = dgvDetalles.Item(i, fila).Value
                        dgvDetalles.Item(i, fila).Value = dgvDetalles.Item(i, fila - 1).Value
                        dgvDetalles.Item(i, fila - 1).Value = aux
                    Next
                    dgvDetalles.CurrentCell = dgvDetalles(columna, fila - 1)
                End If

            Case "Mover Abajo"
                ' Same value swap as "Mover Arriba" but with the row below; nothing happens on the
                ' last row.
                If dgvDetalles.CurrentRow.Index < dgvDetalles.RowCount - 1 Then
                    Dim fila As Integer = dgvDetalles.CurrentRow.Index
                    Dim columna As Integer = dgvDetalles.CurrentCell.ColumnIndex
                    Dim aux As Object
                    For i As Integer = 0 To dgvDetalles.Columns.Count - 1
                        aux = dgvDetalles.Item(i, fila).Value
                        dgvDetalles.Item(i, fila).Value = dgvDetalles.Item(i, fila + 1).Value
                        dgvDetalles.Item(i, fila + 1).Value = aux
                    Next
                    dgvDetalles.CurrentCell = dgvDetalles(columna, fila + 1)
                End If

            Case "Listado Productos"
                ' When the cursor is in the Iva column, only the line's IVA is replaced; any other
                ' column opens the product picker and refills the whole line.
                If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                    ' A line whose family compares equal to "TEXT" is treated as text only, so no
                    ' IVA picker is opened for it.
                    If ValString(dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value, 0, "TEXT") <> "TEXT" Then
                        frmFraFichaIVA.Tag = "Salir"
                        frmFraFichaIVA.ShowDialog()
                        ' SelectItem is read after the modal dialog closes to learn whether
                        ' something was chosen; regIva or regProd is then expected to hold the
                        ' choice.
                        If SelectItem Then
                            Dim Fila As Integer = dgvDetalles.CurrentRow.Index
                            ' When the invoice's RIva_Id is 3, the default rate regIvadef
                            ' overrides the chosen one, the same rule the product and campaign
                            ' paths follow.
                            If mregAlb.RIva_Id = 3 Then 'es IVA por defecto
                                dgvDetalles("Iva_Id", Fila).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", Fila).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", Fila).Value = regIva.Iva_Id
                                dgvDetalles("Iva", Fila).Value = regIva.Iva
                            End If

                            Recalcular()

                        End If
                    End If
                Else
                    frmFraFichaProductos.Tag = "Salir"
                    frmFraFichaProductos.ShowDialog()
                    If SelectItem Then
                        Dim Fila As Integer = dgvDetalles.CurrentRow.Index
                        ' This 0-based value is temporary; the loop after the Select renumbers
                        ' every row from 1.
                        dgvDetalles("LineaAlb", Fila).Value = Fila
                        dgvDetalles("Doc", Fila).Value = "T"
                        dgvDetalles("Fam_Id", Fila).Value = regProd.Fam_Id
                        dgvDetalles("Fam", Fila).Value = regProd.FNombre
                        dgvDetalles("Prod_Id", Fila).Value = regProd.Prod_Id
                        dgvDetalles("Codigo", Fila).Value = regProd.Codigo
                        dgvDetalles("Concepto", Fila).Value = regProd.Nombre
                        ' Text-only products fill just family, code and concept, leaving quantity,
                        ' price, discount, amount and IVA empty, so Recalcular adds nothing for
                        ' them.
                        If regProd.FNombre <> "TEXT" Then
                            dgvDetalles("Unidades", Fila).Value = regProd.Unidades
                            dgvDetalles("Precio", Fila).Value = regProd.Precio
                            dgvDetalles("Dto", Fila).Value = regProd.Dto
                            dgvDetalles("Importe", Fila).Value = 0
                            If mregAlb.RIva_Id = 3 Then 'es IVA por defecto
                                dgvDetalles("Iva_Id", Fila).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", Fila).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", Fila).Value = regProd.Iva_Id
                                dgvDetalles("Iva", Fila).Value = regProd.Iva
                            End If

                            Dim nUds As Double = ValCDbl(dgvDetalles("Unidades", Fila).Value)
                            Dim nPrecio As Double = ValCDbl(dgvDetalles("Precio", Fila).Value)
                            Dim nDto As Double = ValCDbl(dgvDetalles("Dto", Fila).Value)
                            Dim Importe As Double

                            ' The line amount is rounded to 2 decimals both before and after the
                            ' discount. For example, 3 units at 12.50 give 37.50, and a 10
                            ' discount gives 37.50 - 3.75 = 33.75.
                            Importe = nUds * nPrecio
                            Importe = FormatNum(Importe, 2, True)
                            If nDto > 0 Then Importe = Importe - (Importe * nDto / 100)
                            Importe = FormatNum(Importe, 2, True)
                            dgvDetalles("Importe", Fila).Value = Importe

                            Recalcular()

                        End If

                        ' In both branches the cursor lands on Unidades so the quantity can be
                        ' typed next.
                        dgvDetalles.CurrentCell = dgvDetalles("Unidades", Fila)
                    End If
                End If

            Case "Listado de Campañas"
                frmFraListados.Listado = "Campañas"
                frmFraListados.ShowDialog()

                If SelectItem Then
                    SelectItem = False
                    Dim ds As New DataSet
                    Dim sql As String

                    ' Loads the lines of the campaign picked in the listing (regCFra.CFra_Id).
                    ' Inner joins mean a line whose product, family or IVA row is missing is not
                    ' returned.
                    sql = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                    sql += " FROM Iva INNER JOIN"
                    sql += " (CDFra INNER JOIN"
                    sql += " (Productos INNER JOIN Familias"
                    sql += " ON Productos.Fam_Id = Familias.Fam_Id)"
                    sql += " ON CDFra.Prod_Id = Productos.Prod_Id)"
                    sql += " ON Iva.Iva_Id = CDFra.Iva_Id"
                    sql += " WHERE CDFra.CFra_Id=?"
                    sql += " ORDER BY CDFra.Linea"

                    Dim da As New OleDbDataAdapter(sql, ConexionConBD)
                    ' OleDb binds "?" placeholders by position, so the parameter name is not used
                    ' for matching.
                    da.SelectCommand.Parameters.AddWithValue("@CFra_Id", regCFra.CFra_Id)
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    da.FillSchema(ds, SchemaType.Source)
                    da.Fill(ds, "DetCampañas")

                    Dim Fila As Integer
                    For Each rw As DataRow In ds.Tables("DetCampañas").Rows
                        dgvDetalles.Rows.Add()
                        Fila = dgvDetalles.RowCount - 1
                        dgvDetalles("LineaAlb", Fila).Value = Fila + 1
                        ' Campaign lines are tagged "A", while manual and product lines get "T".
                        dgvDetalles("Doc", Fila).Value = "A"
                        dgvDetalles("Fam_Id", Fila).Value = rw("Fam_Id")
                        dgvDetalles("Fam", Fila).Value = rw("Nombre")
                        dgvDetalles("Prod_Id", Fila).Value = rw("Prod_Id")
                        dgvDetalles("Codigo", Fila).Value = rw("Codigo")
                        dgvDetalles("Concepto", Fila).Value = rw("Concepto")
                        If rw("Nombre") <> "TEXT" Then
                            dgvDetalles("Unidades", Fila).Value = rw("Unidades")
                            dgvDetalles("Precio", Fila).Value = rw("Precio")
                            dgvDetalles("Dto", Fila).Value = rw("Dto")
                            ' Campaign lines keep their stored Importe rather than recomputing it
                            ' from units, price and discount.
                            dgvDetalles("Importe", Fila).Value = rw("Importe")
                            If mregAlb.RIva_Id = 3 Then 'es IVA por defecto
                                dgvDetalles("Iva_Id", Fila).Value = regIvadef.Iva_Id
                                dgvDetalles("Iva", Fila).Value = regIvadef.Iva
                            Else
                                dgvDetalles("Iva_Id", Fila).Value = rw("Iva_Id")
                                dgvDetalles("Iva", Fila).Value = rw("Iva")
                            End If
                            ' Called once per non-text line; only the last call's totals matter,
                            ' since each call starts from zero.
                            Recalcular()
                        End If
                    Next
                    ds.Tables.Clear()
                    ds = Nothing
                    da = Nothing
                End If

            Case "Añadir Campañas Activas"
                Dim ds As New DataSet
                Dim sql As String
                ' Reads every campaign header, and the filter below keeps only those whose Doc is
                ' "A" or "T".
                sql = "SELECT * FROM CFra"

                Dim da As New OleDbDataAdapter(sql, ConexionConBD)
                Dim dc As OleDbDataAdapter
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.FillSchema(ds, SchemaType.Source, "CFra")
                da.Fill(ds, "Campañas")

                For Each rw As DataRow In ds.Tables("Campañas").Rows

                    If ValString(rw("Doc"), 0, "") = "A" Or ValString(rw("Doc"), 0, "") = "T" Then
                        ' Abrir el dataset para cada una de las campañas que sean tipo A o T
                        sql = "SELECT CDFra.CDFra_Id,CDFra.Doc,CDFra.Pos,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,CDFra.Concepto,CDFra.Unidades,CDFra.Precio,CDFra.Dto,CDFra.Importe,CDFra.CFra_Id,Iva.Iva_Id,Iva.Iva"
                        sql += " FROM Iva INNER JOIN"
                        sql += " (CDFra INNER JOIN"
                        sql += " (Productos INNER JOIN Familias"
                        sql += " ON Productos.Fam_Id = Familias.Fam_Id)"
                        sql += " ON CDFra.Prod_Id = Productos.Prod_Id)"
                        sql += " ON Iva.Iva_Id = CDFra.Iva_Id"
                        sql += " WHERE CDFra.CFra_Id=?"
                        sql += " ORDER BY CDFra.CDFra_Id"

                        dc = New OleDbDataAdapter(sql, ConexionConBD)
                        dc.SelectCommand.Parameters.AddWithValue("@CFra_Id", rw("CFra_Id"))
                        dc.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        ' FillSchema without a table name adds its schema under a separate table.
                        ' The previous "DetCampañas" is removed before the next Fill so that each
                        ' campaign's lines replace, rather than add to, the earlier ones.
                        dc.FillSchema(ds, SchemaType.Source)
                        If Not IsNothing(ds.Tables("DetCampañas")) Then ds.Tables.Remove("DetCampañas")
                        dc.Fill(ds, "DetCampañas")

                        Dim Fila As Integer
                        ' Appends each detail line after the existing rows, in CDFra_Id order,
                        ' using the same field mapping and IVA rule as "Listado de Campañas".
                        For Each rw2 As DataRow In ds.Tables("DetCampañas").Rows
                            dgvDetalles.Rows.Add()
                            Fila = dgvDetalles.RowCount - 1
                            dgvDetalles("LineaAlb", Fila).Value = Fila + 1
                            dgvDetalles("Doc", Fila).Value = "A"
                            dgvDetalles("Fam_Id", Fila).Value = rw2("Fam_Id")
                            dgvDetalles("Fam", Fila).Value = rw2("Nombre")
                            dgvDetalles("Prod_Id", Fila).Value = rw2("Prod_Id")
                            dgvDetalles("Codigo", Fila).Value = rw2("Codigo")
                            dgvDetalles("Concepto", Fila).Value = rw2("Concepto")
                            If rw2("Nombre") <> "TEXT" Then
                                dgvDetalles("Unidades", Fila).Value = rw2("Unidades")
                                dgvDetalles("Precio", Fila).Value = rw2("Precio")
                                dgvDetalles("Dto", Fila).Value = rw2("Dto")
                                dgvDetalles("Importe", Fila).Value = rw2("Importe")
                                If mregAlb.RIva_Id = 3 Then 'es IVA por defecto
                                    dgvDetalles("Iva_Id", Fila).Value = regIvadef.Iva_Id
                                    dgvDetalles("Iva", Fila).Value = regIvadef.Iva
                                Else
                                    dgvDetalles("Iva_Id", Fila).Value = rw2("Iva_Id")
                                    dgvDetalles("Iva", Fila).Value = rw2("Iva")
                                End If
                            End If
                        Next
                    End If
                Next
                ' A single recalculation after all active campaigns have been added.
                Recalcular()
                ds.Tables.Clear()
                ds = Nothing
                da = Nothing
                dc = Nothing
        End Select

        ' Renumbers LineaAlb 1..n after any change and gives rows with no Doc the "T" tag, so row
        ' order and numbering always agree.
        For Each fila As DataGridViewRow In dgvDetalles.Rows
            fila.Cells("LineaAlb").Value = fila.Index + 1
            If ValString(fila.Cells("Doc").Value, 0, "") = "" Then fila.Cells("Doc").Value = "T"
        Next

        ' Marks the record as modified for every toolbar click, even ones that changed nothing.
        mFichaChange = True
        dgvDetalles.Focus()
    End Sub
#End Region

#Region "Funciones y rutinas del modulo"
    ''' <summary>
    ''' Totals are derived only from each row's Importe and Iva_Id; Unidades, Precio and Dto are not
    ''' read here, so they must already be reflected in Importe.
    ''' </summary>
    Private Sub Recalcular()
        ' Recalcular importes de detalle, importes con descuento
        ' y volver a recalcular IIVa para mostrarlo en la pestaña de Iva
        ' y recalcular los vencimientos
        Dim iRow As Integer
        Dim nBase As Double = 0
        Dim Importe As Double = 0

        ' Totals and per-rate accumulators are zeroed first, so repeated calls never double count.
        tBase = 0
        tIva = 0
        tImporte = 0


        For i As Integer = 0 To UBound(LIva)
            LIva(i).Base = 0
            LIva(i).cIva = 0
            LIva(i).cRec = 0
        Next

        ' recalcular linea a linea la Base e importe de Iva y el acumulado
        Try
            Dim Cantidad As Double
            Dim CIvaL As Double = 0
            Dim fila As DataGridViewRow

            ' If any row raises an exception, the loop stops; the totals built up to that row are
            ' still rounded and shown below.
            For Each fila In dgvDetalles.Rows
                Cantidad = ValCDbl(fila.Cells("Importe").Value)
                Dim nIva As Double = ValCDbl(fila.Cells("Iva_Id").Value)

                nBase = Cantidad
                nBase = FormatNum(nBase, 2, True)
                CIvaL = 0

                ' Rows with no Iva_Id, such as text or blank lines, add their base to tBase but no
                ' tax.
                If nIva > 0 Then
                    For iRow = 0 To UBound(LIva)
                        If nIva = LIva(iRow).Iva_Id Then
                            ' Tax is rounded per line before being added, so totals are sums of
                            ' rounded line amounts. For example, a base of 100.00 at 21 gives
                            ' 21.00; with RIva_Id 2 and Rec 5.2, a further 5.20 makes the line
                            ' total 126.20.
                            CIvaL = nBase * LIva(iRow).Iva / 100
                            CIvaL = FormatNum(CIvaL, 2, True)
                            LIva(iRow).Base += nBase
                            LIva(iRow).cIva += CIvaL
                            ' Only when RIva_Id is 2 is the Rec rate charged; its amount goes into
                            ' cRec and is also counted inside tIva.
                            If mregAlb.RIva_Id = 2 Then
                                Dim cRecL As Double = FormatNum(nBase * LIva(iRow).Rec / 100, 2, True)
                                LIva(iRow).cRec += cRecL
                                CIvaL = CIvaL + cRecL
                            End If
                        End If
                    Next
                End If

                Importe = nBase + CIvaL
                Importe = FormatNum(Importe, 2, True)
                tBase += nBase
                tIva += CIvaL
                tImporte += Importe
            Next

        Catch ex As Exception

        End Try

        ' Rounding the sums again to 2 decimals removes floating-point drift left by the
        ' additions.
        tBase = FormatNum(tBase, 2, True)
        tIva = FormatNum(tIva, 2, True)
        tImporte = FormatNum(tImporte, 2, True)

        ' mostrar los totales
        lblBaseImponible.Text = Format(tBase, "#,##0.00")
        lblIva.Text = Format(tIva, "#,##0.00")
        lblTotalFra.Text = Format(tImporte, "#,##0.00")

        ' calcular el grid del iva
        dgvIvas.Rows.Clear()


        ' iRow counts dgvIvas rows separately from the LIva index, because rates with zero base
        ' are skipped.
        iRow = -1
        For i As Integer = 0 To UBound(LIva)
            If LIva(i).Base <> 0 Then
                dgvIvas.Rows.Add()
                iRow += 1
                dgvIvas.Item("Base", iRow).Value = LIva(i).Base
                dgvIvas.Item("Iva", iRow).Value = LIva(i).Iva
                dgvIvas.Item("cIva", iRow).Value = LIva(i).cIva
                dgvIvas.Item("Rec", iRow).Value = LIva(i).Rec
                dgvIvas.Item("cRec", iRow).Value = LIva(i).cRec
            End If
        Next

        ' recalcular los vencimientos
        dgvIvas.ClearSelection()
        dgvVtos.Rows.Clear()

        ' The due-date schedule is built only for a nonzero total; otherwise dgvVtos is left
        ' empty.
        If tImporte <> 0 Then
            ' When no payment method is set, the default is copied into mregFP, into the invoice
            ' record and into txtFP, so later saves see it too.
            If mregFP.FP_Id = 0 Then
                ' asignar la formapago por defecto
                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM
                mregAlb.FP_Id = regFPdef.FP_Id
                txtFP.Text = regFPdef.Nombre
            End If
            ' The first due date is the invoice date shifted by PDias units of the interval in DM;
            ' each later one is shifted by a further MDias.
            Dim FechaVto As Date = CDate(txtFechaFra.Text)
            FechaVto = DateAdd(mregFP.DM, mregFP.PDias, FechaVto)
            Dim tVto As Double
            ' Each instalment is the total divided by Plazos and rounded; the last one takes the
            ' remainder. For example, 100.00 in 3 instalments gives 33.33, 33.33 and 34.34 -
            ' 33.33... precisely 100.00 - 66.66 = 33.34.
            Dim ImpVto As Double = tImporte / mregFP.Plazos
            ImpVto = FormatNum(ImpVto, 2, True)
            dgvVtos.RowCount = mregFP.Plazos
            For i As Integer = 0 To mregFP.Plazos - 1
                dgvVtos.Item("NPlazo", i).Value = i + 1
                dgvVtos.Item("TPlazo", i).Value = mregFP.Plazos
                ' tVto holds the sum of the earlier instalments, so the last one absorbs any
                ' rounding difference and the schedule adds up exactly to tImporte.
                If i = mregFP.Plazos - 1 Then
                    ImpVto = tImporte - tVto
                End If
                tVto += ImpVto
                dgvVtos.Item("ImpVto", i).Value = ImpVto
                dgvVtos.Item("FechaVto", i).Value = FechaVto
                FechaVto = DateAdd(mregFP.DM, mregFP.MDias, FechaVto)
            Next

            dgvVtos.ClearSelection()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Sets the invoice date to today; Recalcular is not called here, so the due dates keep the old
    ''' date until the next recalculation.
    ''' </summary>
    Private Sub btnFechaFra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFechaFra.Click
        txtFechaFra.Text = Now.Date
        mFichaChange = True
    End Sub

End Class
