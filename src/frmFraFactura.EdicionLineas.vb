' Keeps the invoice's detail grid consistent while the user edits it. KeyPress filters each
' keystroke in the cell editor and KeyDown handles F3 and Delete, while CellEndEdit normalises a
' line once its edit ends. A product picked with F3 fills the whole line, and picking a "TEXT"
' product runs the same blanking path as a typed text line. Every change to quantity, price or
' discount recomputes the line's Importe and then calls Recalcular for the totals. Each path sets
' mFichaChange so that the form knows its record has changed.
Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

    Private Sub dgvDetalles_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit

        Dim s As Integer
        Dim importe As Double, dto As Double, precio As Double, Unidades As Double, nVal As Double
        Dim sVal As String

        ' Only these columns react when an edit ends, but mFichaChange is set after the Select
        ' whatever column was edited.
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name

            Case "Concepto"
                ' A non-empty concept on a line whose family is "TEXT" or blank becomes a
                ' text-only line. It takes the default family from regFamdef, VAT id 1 and blank
                ' numeric cells, and keeps any Doc letter already set.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" Then
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value) = "" Then dgvDetalles("Doc", e.RowIndex).Value = "T"
                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = 1
                        dgvDetalles("Iva", e.RowIndex).Value = ""
                    ElseIf Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" Then
                        If ValString(dgvDetalles("Doc", e.RowIndex).Value) = "" Then dgvDetalles("Doc", e.RowIndex).Value = "T"
                        dgvDetalles("Prod_Id", e.RowIndex).Value = 1
                        dgvDetalles("Codigo", e.RowIndex).Value = "TXT000000"
                        dgvDetalles("Fam_Id", e.RowIndex).Value = regFamdef.Fam_Id
                        dgvDetalles("Fam", e.RowIndex).Value = regFamdef.Nombre
                        dgvDetalles("Unidades", e.RowIndex).Value = ""
                        dgvDetalles("Precio", e.RowIndex).Value = ""
                        dgvDetalles("Dto", e.RowIndex).Value = ""
                        dgvDetalles("Importe", e.RowIndex).Value = ""
                        dgvDetalles("Iva_Id", e.RowIndex).Value = 1
                        dgvDetalles("Iva", e.RowIndex).Value = ""
                    End If
                End If
            Case "Unidades", "Precio", "Dto"
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    ' A non-empty entry is rewritten with two decimals and group separators, while
                    ' an emptied cell is left blank.
                    nVal = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    sVal = nVal.ToString("#,##0.00")
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = sVal
                End If
                ' Importe is computed from the current row rather than from e.RowIndex, so the
                ' current row must be the one being edited.
                s = dgvDetalles.CurrentRow.Index
                Unidades = ValCDbl(dgvDetalles("Unidades", s).Value)
                precio = ValCDbl(dgvDetalles("Precio", s).Value)
                dto = ValCDbl(dgvDetalles("Dto", s).Value)
                ' For example, 3 units at 12.50 with a 10 discount give 37.50, then 37.50 − 3.75 =
                ' 33.75. A discount of zero or below leaves the amount as it is.
                importe = Unidades * precio
                importe = FormatNum(importe, 2, True)
                If dto > 0 Then importe = importe - (importe * dto / 100)
                importe = FormatNum(importe, 2, True)
                dgvDetalles("Importe", s).Value = importe

                Recalcular()
        End Select

        mFichaChange = True

    End Sub

    Private Sub dgvDetalles_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvDetalles.KeyDown
        Dim i As Integer, dto As Double, precio As Double, Unidades As Double, importe As Double

        If e.KeyCode = Keys.F3 Then

            ' F3 in the VAT column picks a VAT rate, and F3 in any other column picks a product
            ' for the current line.
            If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then

                ' Text lines carry product id 1, so they never get a VAT picker.
                If ValCDbl(dgvDetalles("Prod_Id", dgvDetalles.CurrentRow.Index).Value) > 1 Then

                    ' The "Salir" tag is set before each dialog is shown, and SelectItem tells
                    ' afterwards whether the user chose a row.
                    frmFraFichaIVA.Tag = "Salir"
                    frmFraFichaIVA.ShowDialog()

                    If SelectItem = True Then
                        i = dgvDetalles.CurrentRow.Index
                        ' When the invoice's RIva_Id is 3, the default VAT from regIvadef is used
                        ' instead of the rate just chosen.
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", i).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", i).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", i).Value = regIva.Iva_Id
                            dgvDetalles("Iva", i).Value = regIva.Iva
                        End If
                        Recalcular()
                    End If
                End If

            Else

                frmFraFichaProductos.Tag = "Salir"
                frmFraFichaProductos.ShowDialog()

                If SelectItem = True Then
                    i = dgvDetalles.CurrentRow.Index

                    ' LineaFra takes the grid row index, so it counts from zero.
                    dgvDetalles("LineaFra", i).Value = i
                    dgvDetalles("Doc", i).Value = "T"
                    dgvDetalles("Fam_Id", i).Value = regProd.Fam_Id
                    dgvDetalles("Fam", i).Value = regProd.FNombre
                    dgvDetalles("Prod_Id", i).Value = regProd.Prod_Id
                    dgvDetalles("Codigo", i).Value = regProd.Codigo
                    dgvDetalles("Concepto", i).Value = regProd.Nombre

                    ' TEXT products clear the quantity, price, amount and VAT, as a typed text line
                    ' does.
                    If regProd.FNombre <> "TEXT" Then
                        dgvDetalles("Unidades", i).Value = regProd.Unidades
                        dgvDetalles("Precio", i).Value = regProd.Precio
                        dgvDetalles("Dto", i).Value = regProd.Dto
                        dgvDetalles("Importe", i).Value = 0
                        ' The same RIva_Id rule as the VAT picker applies here, overriding the
                        ' product's own VAT.
                        If mregFra.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", i).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", i).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", i).Value = regProd.Iva_Id
                            dgvDetalles("Iva", i).Value = regProd.Iva
                        End If
                        ' The same Importe formula as in CellEndEdit is used here, since values
                        ' set from code do not raise CellEndEdit.
                        Unidades = ValCDbl(dgvDetalles("Unidades", i).Value)
                        precio = ValCDbl(dgvDetalles("Precio", i).Value)
                        dto = ValCDbl(dgvDetalles("Dto", i).Value)
                        importe = Unidades * precio
                        importe = FormatNum(importe, 2, True)
                        If dto > 0 Then importe = importe - (importe * dto / 100)
                        importe = FormatNum(importe, 2, True)
                        dgvDetalles("Importe", i).Value = importe
                        Recalcular()
                    Else
                        ' Fam already holds "TEXT" here, so the Concepto branch blanks the numeric
                        ' cells and VAT of the line.
                        dgvDetalles_CellEndEdit(dgvDetalles, New DataGridViewCellEventArgs(dgvDetalles.Columns("Concepto").Index, i))
                        Recalcular()
                    End If

                    ' Focus goes to Unidades so that the quantity can be typed straight after
                    ' picking.
                    dgvDetalles.CurrentCell = dgvDetalles("Unidades", i)


                End If
            End If
        End If

        ' Delete clears the current cell without entering edit mode, and recalculates the line and
        ' the totals as the end of an edit does. A line of an albarán is not cleared, as it is not
        ' edited here either.
        If e.KeyCode = Keys.Delete AndAlso ValCDbl(dgvDetalles("Alb_Id", dgvDetalles.CurrentCell.RowIndex).Value) = 0 Then
            dgvDetalles.CurrentCell.Value = ""
            ' An emptied Unidades, Precio or Dto skips the formatting but still recomputes Importe
            ' and the totals, while an emptied Concepto changes nothing more.
            dgvDetalles_CellEndEdit(dgvDetalles, New DataGridViewCellEventArgs(dgvDetalles.CurrentCell.ColumnIndex, dgvDetalles.CurrentCell.RowIndex))
        End If

        ' Any key pressed in the grid marks the record as changed, even one that edits nothing.
        mFichaChange = True

    End Sub

    Private Sub dgvDetalles_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvDetalles.EditingControlShowing

        ' The handlers are attached each time an editor is shown and removed on Leave, so that a
        ' reused editor does not run KeyPress twice.
        currentEditor = e.Control
        AddHandler currentEditor.KeyPress, AddressOf currentEditor_KeyPress
        AddHandler currentEditor.Leave, AddressOf EliminarHandlers

    End Sub

    Private Sub currentEditor_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' The editor is treated as a TextBox, since the numeric rules read its Text and selection.
        Dim o As TextBox = sender
        Dim s As String, i As Integer, ColName As String

        ' Backspace always passes through unfiltered in every column.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub

        ColName = dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name

        Select Case ColName
            ' Doc takes a single keystroke: only A, F or T count, and any other key is swallowed.
            ' The cell is then committed at once, and only "TEXT" family lines keep the typed
            ' letter, as any other line is forced to "T".
            Case "Doc"
                s = "AaFfTt"
                If s.IndexOf(e.KeyChar) >= 0 Then
                    If dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value = "TEXT" Then
                        currentEditor.Text = e.KeyChar.ToString.ToUpper
                    Else
                        currentEditor.Text = "T"
                    End If
                End If
                e.Handled = True
                dgvDetalles.EndEdit()

            Case "Concepto"
                ' The check looks at the current length only, so a selection does not free room
                ' and typing stops at 50 characters.
                If currentEditor.Text.Length >= 50 Then
                    e.Handled = True
                End If
            Case "Unidades", "Precio", "Dto", "Importe"
                ' Space toggles between blank and "0". For example, "0,50" is cleared, while "12"
                ' becomes "0".
                If e.KeyChar = Convert.ToChar(Keys.Space) Then
                    If o.Text.StartsWith("0") Then
                        o.Text = ""
                    Else
                        o.Text = "0"
                    End If
                    e.Handled = True
                    Exit Sub
                End If

                ' Only Unidades and Precio accept a minus sign, so a discount or an amount cannot
                ' be typed as negative.
                If dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Unidades" Or dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Precio" Then
                    s = "-1234567890.,"
                Else
                    s = "1234567890.,"
                End If

                If s.Contains(e.KeyChar) = False Then
                    e.Handled = True
                    Exit Sub
                End If

                Select Case e.KeyChar
                    Case ",", "."
                        If e.KeyChar = "," Or e.KeyChar = "." Then
                            ' A dot is turned into a comma. If a comma already exists, the caret
                            ' jumps after it rather than inserting a second one.
                            e.KeyChar = ","
                            i = o.Text.IndexOf(e.KeyChar)
                            If i >= 0 Then
                                o.SelectionLength = 0
                                o.SelectionStart = i + 1
                                e.Handled = True
                            End If
                        End If
                    Case "-"
                        If e.KeyChar = "-" Then
                            ' Minus toggles a leading sign wherever the caret is, then moves the
                            ' caret to the end.
                            If o.Text.StartsWith("-") Then
                                o.Text = o.Text.Substring(1)
                            Else
                                o.Text = "-" & o.Text
                            End If
                            o.SelectionStart = o.TextLength
                            e.Handled = True
                        End If

                    Case Else
                        ' With the caret before a leading minus and nothing selected, the caret
                        ' moves to the end and the digit is dropped. For example, typing 3 into
                        ' "-5" at position 0 leaves "-5" with the caret after the 5.
                        If o.SelectionLength = 0 Then
                            If o.Text.StartsWith("-") Then
                                If o.SelectionStart = 0 Then
                                    o.SelectionStart = o.TextLength
                                    e.Handled = True
                                End If
                            End If
                        End If
                End Select

        End Select

    End Sub

    Private Sub EliminarHandlers(ByVal sender As Object, ByVal e As EventArgs)
        ' Both handlers are detached from the control that lost focus, pairing each AddHandler
        ' made when the editor was shown.
        RemoveHandler DirectCast(sender, Control).KeyPress, AddressOf currentEditor_KeyPress
        RemoveHandler DirectCast(sender, Control).Leave, AddressOf EliminarHandlers
    End Sub

End Class
