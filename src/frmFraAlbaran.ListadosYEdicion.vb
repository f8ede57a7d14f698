Imports System.Data.OleDb

Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

    Private Sub btnListFP_Click(sender As System.Object, e As System.EventArgs) Handles btnListFP.Click
        'facilita el listado, llama al modo listado y allí graba el registro para actualizar la ficha
        'SelectItem=True indica que se ha seleccionado un elemento del listado

        frmFraListados.Listado = "FP"
        frmFraListados.ShowDialog()
        ' The list form sets SelectItem when a row is picked. It is cleared here so a later dialog
        ' closed without a choice is not read as a selection.
        If SelectItem Then
            SelectItem = False
            mregFP = regFP
            mregAlb.FP_Id = regFP.FP_Id
            txtFP.Text = mregFP.Nombre
            Recalcular()
            mFichaChange = True
        End If
    End Sub

    Private Sub btnListClientes_Click(sender As System.Object, e As System.EventArgs) Handles btnListClientes.Click
        'facilita el listado, llama al modo listado y allí graba el registro para actualizar la ficha
        'SelectItem=True indica que se ha seleccionado un elemento del listado

        frmFraFichaClientes.Tag = "Salir"
        frmFraFichaClientes.ShowDialog()
        If SelectItem Then
            mregCli = regCli
            ' RIva_Id is read in dgvDetalles_KeyDown when a product or VAT is chosen; a value of 3
            ' there forces the default VAT regIvadef on the line.
            mregAlb.FP_Id = mregCli.FP_Id
            mregAlb.RIva_Id = mregCli.RIva_Id

            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Nombre
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtBanco.Text = mregCli.Banco
            txtBIC.Text = mregCli.BIC
            txtIBAN.Text = mregCli.IBAN

            txtObservCliente.Text = mregCli.ObservInt
            txtObservAlbaranImp.Text = mregCli.ObservAlb
            txtObservFacturaImp.Text = mregCli.ObservFra

            Dim dat As New DataSet
            Dim sel As String = "SELECT * FROM FP " & _
                    "WHERE FP_Id = ?"
            Dim dac As New OleDbDataAdapter(sel, ConexionConBD)
            ' OleDb binds parameters by position to the ? placeholder; the name given here is not
            ' used for matching.
            dac.SelectCommand.Parameters.Add("@FP_Id", OleDbType.Integer).Value = mregCli.FP_Id
            dac.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dac.FillSchema(dat, SchemaType.Source, "FP")
            dac.Fill(dat, "FP")
            ' A customer whose FP_Id has no row in FP gets the default payment method, so txtFP
            ' and mregAlb.FP_Id always receive a value.
            If dat.Tables("FP").Rows.Count = 0 Then
                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM
            Else
                With dat.Tables("FP").Rows(0)
                    mregFP.FP_Id = .Item("FP_Id")
                    mregFP.Nombre = .Item("Nombre")
                    mregFP.Plazos = .Item("Plazos")
                    mregFP.PDias = .Item("PDias")
                    mregFP.MDias = .Item("MDias")
                    mregFP.DM = .Item("DM")
                End With
            End If
            ' This replaces the FP_Id copied from the customer above with the one actually found,
            ' or the default.
            mregAlb.FP_Id = mregFP.FP_Id
            txtFP.Text = mregFP.Nombre

            Recalcular()

            mFichaChange = True
            'cerrar conexion y eliminar tabla del dataset
            Try
                dat.Tables.Clear()
                dac.Dispose()
                dat.Dispose()
            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub dgvDetalles_CellBeginEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvDetalles.CellBeginEdit
        'nombre del campo
        Dim nc As String = dgvDetalles.Columns(e.ColumnIndex).Name
        If nc = "Unidades" _
            Or nc = "Precio" _
            Or nc = "Dto" _
            Then
            ' Units, price and discount cannot be edited on text lines or on lines with no family,
            ' so Importe only comes from product lines.
            If dgvDetalles("Fam", e.RowIndex).Value = "TEXT" _
                Or Trim(dgvDetalles("Fam", e.RowIndex).Value) = "" _
                Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        'si va a editar la ultima linea es posible que haya que añadir una linea más
        If e.RowIndex = dgvDetalles.RowCount - 1 Then
            dgvDetalles.Rows.Add()
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("LineaAlb").Value = dgvDetalles.RowCount
            dgvDetalles.Rows(dgvDetalles.RowCount - 1).Cells("Doc").Value = "T"
        End If
        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Unidades", "Precio", "Dto"
                ' The editor gets the number without group separators. Under a comma-decimal
                ' culture, 1234,5 shows as "1234,50" while editing and as "1.234,50" after
                ' CellEndEdit. The key filter only lets digits, sign and one comma in.
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
                    Dim rn As String
                    Dim r As Double
                    r = Convert.ToDouble(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    rn = Format(r, "###0.00")
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = rn
                End If
        End Select
        mFichaChange = True
    End Sub

    Private Sub dgvDetalles_CellEndEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetalles.CellEndEdit
        Dim lin As Integer
        Dim prc As Double
        Dim uds As Double
        Dim imp As Double
        Dim dto As Double
        Dim imps As String


        Select Case dgvDetalles.Columns(e.ColumnIndex).Name
            Case "Concepto"
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then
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
                If Trim(dgvDetalles(e.ColumnIndex, e.RowIndex).Value) <> "" Then


                    prc = ValCDbl(dgvDetalles(e.ColumnIndex, e.RowIndex).Value)
                    imps = prc.ToString("#,##0.00")
                    dgvDetalles(e.ColumnIndex, e.RowIndex).Value = imps

                End If
                lin = dgvDetalles.CurrentRow.Index
                uds = ValCDbl(dgvDetalles("Unidades", lin).Value)
                prc = ValCDbl(dgvDetalles("Precio", lin).Value)
                dto = ValCDbl(dgvDetalles("Dto", lin).Value)
                ' Importe is uds × prc, passed through FormatNum, then reduced by Dto percent and
                ' passed again. For example, 3 × 2,50 = 7,50, and with Dto 10 it becomes 6,75. A
                ' Dto of zero or less leaves the amount unchanged.
                imp = uds * prc
                imp = FormatNum(imp, 2, True)
                If dto > 0 Then
                    imp = imp - (imp * dto / 100)
                End If
                imp = FormatNum(imp, 2, True)
                dgvDetalles("Importe", lin).Value = imp
                Recalcular()
        End Select
        mFichaChange = True
    End Sub


    Private Sub dgvDetalles_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvDetalles.KeyDown
        Dim indice As Integer
        If e.KeyCode = Keys.F3 Then
            If dgvDetalles.CurrentCell.ColumnIndex = dgvDetalles.Columns("Iva").Index Then
                If ValCDbl(dgvDetalles("Prod_Id", dgvDetalles.CurrentRow.Index).Value) > 1 Then
                    frmFraFichaIVA.Tag = "Salir"
                    frmFraFichaIVA.ShowDialog()
                    If SelectItem Then
                        indice = dgvDetalles.CurrentRow.Index
                        ' When the customer's RIva_Id is 3, the chosen VAT is ignored and the
                        ' default one is written instead.
                        If mregAlb.RIva_Id = 3 Then

                            dgvDetalles("Iva_Id", indice).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", indice).Value = regIvadef.Iva

                        Else
                            dgvDetalles("Iva_Id", indice).Value = regIva.Iva_Id
                            dgvDetalles("Iva", indice).Value = regIva.Iva
                        End If
                        Recalcular()
                    End If
                End If
            Else
                'abre frmFraFichaProductos y devuelve regProd
                frmFraFichaProductos.Tag = "Salir"
                frmFraFichaProductos.ShowDialog()
                If SelectItem Then
                    Dim prc As Double
                    Dim uds As Double
                    Dim imp As Double
                    Dim dto As Double

                    indice = dgvDetalles.CurrentRow.Index
                    ' LineaAlb is the one-based line number, as on the other rows.
                    dgvDetalles("LineaAlb", indice).Value = indice + 1
                    dgvDetalles("Doc", indice).Value = "T"
                    dgvDetalles("Fam_Id", indice).Value = regProd.Fam_Id
                    dgvDetalles("Fam", indice).Value = regProd.FNombre
                    dgvDetalles("Prod_Id", indice).Value = regProd.Prod_Id
                    dgvDetalles("Codigo", indice).Value = regProd.Codigo
                    dgvDetalles("Concepto", indice).Value = regProd.Nombre
                    ' Products of the TEXT family fill only family, code and concept; units,
                    ' price, VAT and Importe keep whatever the row held.
                    If regProd.FNombre <> "TEXT" Then
                        dgvDetalles("Unidades", indice).Value = regProd.Unidades
                        dgvDetalles("Precio", indice).Value = regProd.Precio
                        dgvDetalles("Dto", indice).Value = regProd.Dto
                        dgvDetalles("Importe", indice).Value = 0
                        If mregAlb.RIva_Id = 3 Then
                            dgvDetalles("Iva_Id", indice).Value = regIvadef.Iva_Id
                            dgvDetalles("Iva", indice).Value = regIvadef.Iva
                        Else
                            dgvDetalles("Iva_Id", indice).Value = regProd.Iva_Id
                            dgvDetalles("Iva", indice).Value = regProd.Iva
                        End If

                        ' Importe is worked out as in CellEndEdit.
                        uds = ValCDbl(dgvDetalles("Unidades", indice).Value)
                        prc = ValCDbl(dgvDetalles("Precio", indice).Value)
                        dto = ValCDbl(dgvDetalles("Dto", indice).Value)
                        imp = uds * prc
                        imp = FormatNum(imp, 2, True)
                        If dto > 0 Then
                            imp = imp - (imp * dto / 100)
                        End If
                        imp = FormatNum(imp, 2, True)
                        dgvDetalles("Importe", indice).Value = imp
                        Recalcular()
                    End If
                    dgvDetalles.CurrentCell = dgvDetalles("Unidades", indice)
                End If
            End If

        End If

        'si se pulsa SUPR vaciar campo
        If e.KeyCode = Keys.Delete Then
            dgvDetalles.CurrentCell.Value = ""
        End If

        ' Any key in the grid, including navigation keys, marks the record as changed.
        mFichaChange = True
    End Sub


    ''' <summary>
    ''' Evento que proporciona acceso al objeto TextBox (editor) que se está utilizando en modo edición en una celda del DataGridView
    ''' </summary>
    ''' <remarks>Permite acceder a las propiedades del TextBox para manipular el texto en la edición de la celda.
    ''' Para mayor información observar el manejador del KeyPress que se adicionó al evento</remarks>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>https://msdn.microsoft.com/en-us/library/windows/forms/ms171342(v=vs.90).aspx
    ''' </remarks>
    Private Sub dgvDetalles_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvDetalles.EditingControlShowing
        ' The grid reuses the same editing control across cells, so this runs again for every
        ' edit. The Leave handler removes both handlers; without that, KeyPress would fire once
        ' more for each earlier edit.
        currentEditor = e.Control
        AddHandler currentEditor.KeyPress, AddressOf currentEditor_KeyPress
        'eliminar un objeto retirar los handlers que se han agregado dinamicamente
        'https://msdn.microsoft.com/en-us/library/windows/forms/ms171341(v=vs.100).aspx?cs-save-lang=1&cs-lang=vb#code-snippet-1
        AddHandler currentEditor.Leave, AddressOf EliminarHandlers
    End Sub


    ''' <summary>
    '''     Manejar el teclado en las celdas
    ''' </summary>
    ''' <remarks>Ajusta el formato del texto en las celdas del DataGridView durante la edición 
    ''' (Doc, Concepto, Unidades, Precio, Dto, Importe)</remarks>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub currentEditor_KeyPress(sender As Object, e As KeyPressEventArgs)


        ' Every editable column must use a TextBox editor; any other editing control would make
        ' this cast throw.
        Dim txtEditor As TextBox = DirectCast(sender, TextBox)
        Dim pos As Integer
        Dim vv As String
        'retroceso
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        Else
            Select Case dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name
                Case "Doc" 'solo admite los caracteres grabados en vv
                    ' Only A, F or T in either case are taken, and a line whose family is not TEXT
                    ' always gets "T". Every key is swallowed and the edit committed at once, so
                    ' the cell holds a single character.
                    vv = "AaFfTt"
                    If vv.IndexOf(e.KeyChar) >= 0 Then     'no es preciso comprobar si es TEXT, No pasa nada si se introduce la A y se pone en blanco
                        If dgvDetalles("Fam", dgvDetalles.CurrentRow.Index).Value = "TEXT" Then
                            txtEditor.Text = e.KeyChar.ToString.ToUpper
                        Else
                            txtEditor.Text = "T"
                        End If
                    End If
                    ' - PISA LA TECLA Y CONFIRMA EL VALOR EN LA CELDA
                    e.Handled = True
                    dgvDetalles.EndEdit()
                Case "Concepto"
                    ' Typing stops at 50 characters; text already longer is kept.
                    If txtEditor.Text.Length >= 50 Then e.Handled = True
                Case "Unidades", "Precio", "Dto", "Importe"
                    ' Space toggles the cell: text starting with "0" is cleared, and anything else
                    ' becomes "0". For example, "12,5" → "0" → "".
                    If e.KeyChar = Convert.ToChar(Keys.Space) Then
                        'blanquear o poner cero
                        If txtEditor.Text.StartsWith("0") Then
                            txtEditor.Text = ""
                        Else
                            txtEditor.Text = "0"
                        End If
                        e.Handled = True
                        'salir
                        Exit Sub
                    End If
                    ' Only Unidades and Precio accept a minus sign; Dto and Importe can only be
                    ' typed as non-negative.
                    If dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Unidades" Or
                        dgvDetalles.Columns(dgvDetalles.CurrentCell.ColumnIndex).Name = "Precio" Then

                        vv = "-1234567890.,"
                    Else
                        vv = "1234567890.,"
                    End If
                    If Not vv.Contains(e.KeyChar) Then
                        e.Handled = True
                        Exit Sub
                    Else
                        Select Case e.KeyChar
                            Case ".", ","
                                If e.KeyChar = "," Or e.KeyChar = "." Then
                                    ' Both "." and "," become a comma, so the decimal separator is
                                    ' taken to be a comma. If one already exists, the caret jumps
                                    ' past it instead of adding a second.
                                    e.KeyChar = ","c
                                    'si ya hay una coma poner cursor despues de la coma
                                    pos = txtEditor.Text.IndexOf(e.KeyChar)
                                    If pos >= 0 Then
                                        txtEditor.SelectionLength = 0    'deselecciona
                                        txtEditor.SelectionStart = pos + 1
                                        e.Handled = True
                                    End If
                                End If
                            Case "-"
                                If e.KeyChar = "-" Then
                                    'invierte el signo si es negativo
                                    If txtEditor.Text.StartsWith("-") Then
                                        ' Minus toggles the sign wherever the caret is and moves
                                        ' the caret to the end, e.g. "12" → "-12" → "12".
                                        txtEditor.Text = txtEditor.Text.Substring(1)
                                    Else
                                        txtEditor.Text = "-" & txtEditor.Text
                                    End If
                                    txtEditor.SelectionStart = txtEditor.TextLength
                                    e.Handled = True
                                End If
                            Case Else

                                'bloquear que se ponga un digito a la izquierda de un signo menos
                                'no se puede poner un digito si el texto empieza por menos y el cursor esta al principio de la cadena
                                'no llegaria a entrar si se pusiera un signo menos
                                '- 1    -12     -12,2
                                If txtEditor.SelectionLength = 0 Then 'no hay texto seleccionado
                                    If txtEditor.Text.StartsWith("-") Then
                                        If txtEditor.SelectionStart = 0 Then
                                            'texto empieza por - y selectionstart esta al principio
                                            txtEditor.SelectionStart = txtEditor.TextLength
                                            e.Handled = True    'prevenir cambios
                                        End If
                                    End If
                                End If
                        End Select
                    End If
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Retirar manejadores anexados dinamicamente en el evento EditingControlShowing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EliminarHandlers(sender As Object, e As EventArgs)

        ' Both handlers are removed as a pair, matching the two AddHandler calls, so the reused
        ' editor starts the next cell with none attached.
        RemoveHandler DirectCast(sender, Control).KeyPress, AddressOf currentEditor_KeyPress
        RemoveHandler DirectCast(sender, Control).Leave, AddressOf EliminarHandlers

    End Sub

End Class
