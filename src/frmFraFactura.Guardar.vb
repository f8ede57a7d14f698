' Builds and saves invoices for the frmFraFactura form. NuevaFacturaDat turns the invoice on
' screen into a new, unsaved one for the same client. It proposes the next number and the latest
' stored date, and it detaches the detail lines from their stored rows. GuardarFactura checks the
' number, client, payment method and date order. It then writes the Facturas row, its Detalles
' rows and, when asked, its Recibos rows inside one transaction on the shared ConexionConBD. The
' two methods meet in mregFra: NuevaFacturaDat zeroes Fra_Id and numero, so the next
' GuardarFactura inserts a row instead of updating one.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form

    Private Sub NuevaFacturaDat()
        ' With no client selected there is nothing to copy, so the work goes to NuevaFactura
        ' instead.
        If mregCli.Cl_Id = 0 Then
            NuevaFactura()
        Else
            Dim num As Long
            Dim fecha As Date
            Dim sSql As String
            Try
                sSql = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
                Dim cmd As New OleDbCommand(sSql, ConexionConBD)
                If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
                ' On an empty table Max gives a null that cannot be converted to Long, so the
                ' exception lands in the Catch, which starts numbering at 1 with today's date.
                num = cmd.ExecuteScalar
                cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
                fecha = cmd.ExecuteScalar

                ' The next number is one past the highest stored one, so a maximum of 41 becomes
                ' 42.
                num = num + 1
            Catch ex As Exception
                ' Any failure in either query resets both values, so a failing date read also
                ' throws away a number that was already read.
                num = 1
                fecha = Now.Date
            End Try
            ' The shared connection is closed after each use and is opened again on demand before
            ' the next query.
            If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

            ' Five-digit padding, so 42 is shown as 00042.
            txtNumFra.Text = Format(num, "00000")
            txtFechaFra.Text = fecha

            ' These are zeroed so that GuardarFactura sees a new invoice: it inserts a row and
            ' takes 0 as the previous number.
            mregFra.Fra_Id = 0
            mregFra.numero = 0
            Dim rLin As DataGridViewRow
            ' Grid lines keep their content but lose their Alb_Id and Fra_Id links and are marked
            ' with Doc "T", so the copy does not point at the source invoice's records.
            For Each rLin In dgvDetalles.Rows
                rLin.Cells.Item("Alb_Id").Value = DBNull.Value
                rLin.Cells.Item("Fra_Id").Value = DBNull.Value
                rLin.Cells.Item("Doc").Value = "T"
            Next
            dgvAlbaranes.Rows.Clear()

            ' Marks the form as holding unsaved data and puts the user on the first tab with the
            ' whole number selected, ready to be typed over.
            mFichaChange = True
            mNumFraChange = False
            TabControl1.SelectedIndex = 0
            txtNumFra.SelectionLength = txtNumFra.TextLength
        End If
    End Sub

    ''' <summary>
    ''' Every check that can refuse the save runs before any row is written, and each refusal after
    ''' the connection opens jumps to TerminarConDB, which only closes and disposes.
    ''' </summary>
    Private Sub GuardarFactura()
        Dim numero As Long = ValCDbl(txtNumFra.Text)
        ' num_ant is the number the invoice held before this save, and 0 for a new one. Comparing
        ' it with the typed number decides between a plain update and a renumbering, and it is
        ' restored on every refusal or failure.
        Dim num_ant As Long = mregFra.numero

        ' The accepted range is 1 to 10000 inclusive. This check runs before the connection is
        ' opened, so nothing needs closing on this exit.
        If numero < 1 Or numero > 10000 Then
            MsgBox("Número de factura no válido." & vbCrLf & _
                  "El Número debe estar entre 1 y 10.000", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If
        If mregCli.Cl_Id = 0 Then
            MsgBox("No hay Cliente seleccionado.", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If
        If mregFra.FP_Id = 0 Then
            MsgBox("No hay Forma de Pago seleccionada.", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If

        ' When RIva_Id is 3, each line that already has a nonzero Iva_Id gets the regIvadef
        ' values. Recalcular then runs so that the totals read below reflect them; lines with no
        ' Iva_Id get the default later, when the detail rows are written.
        If mregFra.RIva_Id = 3 Then
            For i As Integer = 0 To dgvDetalles.RowCount - 1
                If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) > 0 Then
                    dgvDetalles.Item("Iva_Id", i).Value = regIvadef.Iva_Id
                    dgvDetalles.Item("Iva", i).Value = regIvadef.Iva
                End If
            Next
            Recalcular()
        End If

        Dim dSet As DataSet
        Dim dAdap As OleDbDataAdapter
        Dim bdCmd As OleDbCommandBuilder
        Dim dAdapD As OleDbDataAdapter
        Dim bdCmdD As OleDbCommandBuilder
        Dim dAdapR As OleDbDataAdapter
        Dim bdCmdR As OleDbCommandBuilder
        Dim dTran As OleDbTransaction

        Dim cmd As OleDbCommand
        Dim reg As DataRow
        Dim sSql As String
        Try
            dSet = New DataSet()
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()

            ' Every command and adapter below is enlisted in this transaction, so the invoice, its
            ' lines and its receipts are committed or rolled back together.
            dTran = ConexionConBD.BeginTransaction()

            ' With gProgramaDemo set, any save, edits included, is refused once 5 or more invoices
            ' are stored. If the count query itself fails, the save goes on.
            If gProgramaDemo Then
                Try
                    sSql = "SELECT COUNT(Fra_Id) FROM Facturas"
                    cmd = New OleDbCommand(sSql, ConexionConBD)
                    cmd.Transaction = dTran
                    Dim NumReg As Integer
                    NumReg = cmd.ExecuteScalar()
                    cmd.Dispose()
                    If NumReg > 4 Then
                        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()
                        dSet.Dispose()
                        sSql = "Este es un Programa Demostración." & vbCrLf & vbCrLf
                        sSql = sSql & "Está limitado a poder Grabar solo 5 Facturas."
                        MsgBox(sSql, MsgBoxStyle.OkOnly, "")
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            End If

            ' The fallback bounds are the current calendar year; each is replaced by a
            ' neighbouring invoice's date when its query returns one.
            Dim FechaIniEjer As Date
            Dim FechaFinEjer As Date
            FechaIniEjer = DateSerial(Now.Year, 1, 1)
            FechaFinEjer = DateSerial(Now.Year, 12, 31)

            mregFra.fecha = ValCDate(txtFechaFra.Text, "E", Now.Date)
            ' The upper bound is the earliest date among higher-numbered invoices, so dates follow
            ' the order of numbers. For example, number 42 dated 10 March is refused if 43 is
            ' dated 5 March. With no higher number the result cannot be read as a date, so 31
            ' December stays the limit.
            sSql = "SELECT Min(Fecha) AS MaxFecha FROM Facturas" & " WHERE Numero > " & numero
            cmd = New OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = dTran
            Try
                FechaFinEjer = cmd.ExecuteScalar
            Catch ex As Exception
            End Try
            If mregFra.fecha > FechaFinEjer Then
                MsgBox("Error : La fecha es posterior a la fecha de la siguiente Factura.", MsgBoxStyle.OkOnly, "")
                GoTo TerminarConDB
            End If

            ' The lower bound is the latest date among lower-numbered invoices. Both checks are
            ' strict, so a date equal to a neighbour's is allowed.
            cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas" & " WHERE Numero < " & numero
            Try
                FechaIniEjer = cmd.ExecuteScalar
            Catch ex As Exception
            End Try
            cmd.Dispose()

            If mregFra.fecha < FechaIniEjer Then
                MsgBox("Error : La fecha es anterior a la fecha de la Factura anterior.", MsgBoxStyle.OkOnly, "")
                GoTo TerminarConDB
            End If

            ' For an existing invoice that keeps its number, this count includes the invoice
            ' itself, which is why it is only consulted when inserting or renumbering.
            sSql = "SELECT count(Fra_Id) FROM Facturas WHERE Numero = " & numero
            cmd = New OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = dTran
            Dim numBD As Integer
            numBD = cmd.ExecuteScalar
            cmd.Dispose()

            mregFra.numero = numero
            mregFra.Cl_Id = mregCli.Cl_Id

            ' The totals are the form's tBase, tIva and tImporte as last computed, after the
            ' Recalcular above when it ran.
            mregFra.base = tBase
            mregFra.CuotaIVA = tIva
            mregFra.Importe = tImporte

            mregFra.ObservFra = ValString(txtObservFacturaInt.Text, 255, "")
            mregFra.ObservFraImpr = ValString(txtObservFacturaImp.Text, 255, "")

            ' For a new invoice Fra_Id is 0 and no row comes back, but FillSchema still gives the
            ' table its columns and key, so NewRow works; otherwise Rows(0) is the stored invoice.
            ' The command builder derives its insert, update and delete statements from this
            ' SELECT.
            sSql = "SELECT * FROM Facturas WHERE Fra_Id = " & mregFra.Fra_Id
            dAdap = New OleDbDataAdapter(sSql, ConexionConBD)
            dAdap.SelectCommand.Transaction = dTran
            bdCmd = New OleDbCommandBuilder(dAdap)
            dAdap.UpdateCommand = bdCmd.GetUpdateCommand
            dAdap.InsertCommand = bdCmd.GetInsertCommand
            dAdap.DeleteCommand = bdCmd.GetDeleteCommand
            dAdap.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dAdap.FillSchema(dSet, SchemaType.Source, "Facturas")
            dAdap.Fill(dSet, "Facturas")

            ' Each refusal below gives back the number the invoice had, so the caller does not
            ' reopen another invoice under the refused one.
            If mregFra.Fra_Id = 0 Then
                If numBD > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe una Factura con ese Numero.", MsgBoxStyle.OkOnly, "")
                    mregFra.numero = num_ant
                    GoTo TerminarConDB
                Else
                    ' Fra_Id is not set here; it is read back by number after the save.
                    reg = dSet.Tables("Facturas").NewRow
                    reg("Numero") = mregFra.numero
                    reg("Fecha") = mregFra.fecha
                    reg("Cl_Id") = mregFra.Cl_Id
                    reg("Base") = mregFra.base
                    reg("IVA") = mregFra.Iva
                    reg("CuotaIVA") = mregFra.CuotaIVA
                    reg("Importe") = mregFra.Importe
                    reg.Item("FP_Id") = mregFra.FP_Id
                    reg.Item("RIva_Id") = mregFra.RIva_Id
                    reg("ObservFra") = mregFra.ObservFra
                    reg("ObservFraImpr") = mregFra.ObservFraImpr
                    dSet.Tables("Facturas").Rows.Add(reg)
                    dAdap.Update(dSet, "Facturas")
                    reg = Nothing
                End If
            Else
                ' With the same number as before, the stored row is overwritten in place with no
                ' duplicate check, since the number is its own.
                If num_ant = numero Then
                    reg = dSet.Tables("Facturas").Rows(0)
                    reg("Numero") = mregFra.numero
                    reg("Fecha") = mregFra.fecha
                    reg("Cl_Id") = mregFra.Cl_Id
                    reg("Base") = mregFra.base
                    reg("IVA") = mregFra.Iva
                    reg("CuotaIVA") = mregFra.CuotaIVA
                    reg("Importe") = mregFra.Importe
                    reg("FP_Id") = mregFra.FP_Id
                    reg("RIva_Id") = mregFra.RIva_Id
                    reg("ObservFra") = mregFra.ObservFra
                    reg("ObservFraImpr") = mregFra.ObservFraImpr
                    dAdap.Update(dSet, "Facturas")
                    reg = Nothing
                Else
                    ' Renumbering is refused when another invoice already holds the target number;
                    ' otherwise the user must confirm before the row changes.
                    If numBD > 0 Then
                        MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe una Factura con ese Numero.", MsgBoxStyle.OkOnly, "")
                        mregFra.numero = num_ant
                        GoTo TerminarConDB
                    Else
                        If MsgBox("Se ha cambiado el Numero de la Factura." & vbCrLf & vbCrLf & _
                                  "¿Desea Guardar los cambios?", _
                                  MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
                            mregFra.numero = num_ant
                            GoTo TerminarConDB
                        End If
                        reg = dSet.Tables("Facturas").Rows(0)
                        reg("Numero") = mregFra.numero
                        reg("Fecha") = mregFra.fecha
                        reg("Cl_Id") = mregFra.Cl_Id
                        reg("Base") = mregFra.base
                        reg("IVA") = mregFra.Iva
                        reg("CuotaIVA") = mregFra.CuotaIVA
                        reg("Importe") = mregFra.Importe
                        reg("FP_Id") = mregFra.FP_Id
                        reg("RIva_Id") = mregFra.RIva_Id
                        reg("ObservFra") = mregFra.ObservFra
                        reg("ObservFraImpr") = mregFra.ObservFraImpr
                        dAdap.Update(dSet, "Facturas")
                        dSet.AcceptChanges()
                        reg = Nothing
                    End If
                End If
            End If

            ' Reading Fra_Id back by number gives a just-inserted invoice its id, and the lines
            ' and receipts saved next reference it.
            sSql = "SELECT Fra_Id FROM Facturas" & " WHERE Numero = " & numero
            cmd = New OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = dTran
            mregFra.Fra_Id = cmd.ExecuteScalar
            cmd.Dispose()

            ' Stored lines are reused in order rather than deleted and inserted again. Each
            ' non-empty grid line overwrites the next unused stored row, extra lines are appended
            ' as new rows, and leftover stored rows are deleted.
            sSql = "SELECT * FROM Detalles WHERE Fra_Id = " & mregFra.Fra_Id
            dAdapD = New OleDbDataAdapter(sSql, ConexionConBD)
            dAdapD.SelectCommand.Transaction = dTran
            bdCmdD = New OleDbCommandBuilder(dAdapD)
            dAdapD.UpdateCommand = bdCmdD.GetUpdateCommand
            dAdapD.InsertCommand = bdCmdD.GetInsertCommand
            dAdapD.DeleteCommand = bdCmdD.GetDeleteCommand
            dAdapD.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dAdapD.FillSchema(dSet, SchemaType.Source, "Detalles")
            dAdapD.Fill(dSet, "Detalles")

            Dim lNumLin As Integer
            lNumLin = dgvDetalles.RowCount
            Dim lNumReg As Integer
            lNumReg = dSet.Tables("Detalles").Rows.Count

            Dim NumLin As Integer = 0
            Dim regD As DataRow
            For i As Integer = 0 To lNumLin - 1
                ' NumLin counts the non-empty lines written so far. It is the index of the next
                ' stored row to reuse and, plus one, the LineaFra value, so lines are renumbered
                ' 1, 2, 3 with blank lines squeezed out.
                If NumLin <= lNumReg - 1 Then
                    ' A line whose Concepto is empty is skipped and uses up no stored row.
                    If dgvDetalles("Concepto", i).Value <> "" Then
                        regD = dSet.Tables("Detalles").Rows(NumLin)
                        regD("LineaFra") = NumLin + 1
                        regD("Doc") = dgvDetalles("Doc", i).Value
                        regD("Fam_Id") = dgvDetalles("Fam_Id", i).Value
                        regD("Prod_Id") = dgvDetalles("Prod_Id", i).Value
                        regD("Concepto") = dgvDetalles("Concepto", i).Value
                        regD("Unidades") = ValCDbl(dgvDetalles("Unidades", i).Value)
                        regD("Precio") = ValCDbl(dgvDetalles("Precio", i).Value)
                        regD("Dto") = ValCDbl(dgvDetalles("Dto", i).Value)
                        regD("Importe") = ValCDbl(dgvDetalles("Importe", i).Value)
                        ' A line without an Iva_Id is stored with regIvadef's Iva_Id.
                        If ValCDbl(dgvDetalles("Iva_Id", i).Value) = 0 Then
                            regD("Iva_Id") = regIvadef.Iva_Id
                        Else
                            regD("Iva_Id") = ValCDbl(dgvDetalles("Iva_Id", i).Value)
                        End If
                        regD("Fra_Id") = mregFra.Fra_Id
                        regD("LineaAlb") = ValCDbl(dgvDetalles("LineaAlb", i).Value)
                        regD("Alb_Id") = ValField(dgvDetalles("Alb_Id", i).Value, "Id", 0, DBNull.Value)
                        regD = Nothing
                        NumLin += 1
                    End If
                Else
                    ' Once the stored rows are used up, the remaining non-empty lines become new
                    ' rows, filled exactly like reused ones.
                    If dgvDetalles("Concepto", i).Value <> "" Then
                        regD = dSet.Tables("Detalles").NewRow
                        regD("LineaFra") = NumLin + 1
                        regD("Doc") = dgvDetalles("Doc", i).Value
                        regD("Fam_Id") = dgvDetalles("Fam_Id", i).Value
                        regD("Prod_Id") = dgvDetalles("Prod_Id", i).Value
                        regD("Concepto") = dgvDetalles("Concepto", i).Value
                        regD("Unidades") = ValCDbl(dgvDetalles("Unidades", i).Value)
                        regD("Precio") = ValCDbl(dgvDetalles("Precio", i).Value)
                        regD("Dto") = ValCDbl(dgvDetalles("Dto", i).Value)
                        regD("Importe") = ValCDbl(dgvDetalles("Importe", i).Value)
                        If ValCDbl(dgvDetalles("Iva_Id", i).Value) = 0 Then
                            regD("Iva_Id") = regIvadef.Iva_Id
                        Else
                            regD("Iva_Id") = ValCDbl(dgvDetalles("Iva_Id", i).Value)
                        End If
                        regD("Fra_Id") = mregFra.Fra_Id
                        regD("LineaAlb") = ValCDbl(dgvDetalles("LineaAlb", i).Value)
                        regD("Alb_Id") = ValField(dgvDetalles("Alb_Id", i).Value, "Id", 0, DBNull.Value)
                        dSet.Tables("Detalles").Rows.Add(regD)
                        regD = Nothing
                        NumLin += 1
                    End If
                End If
            Next i
            ' Example: with 5 stored rows and 3 non-empty lines, NumLin ends at 3, so i runs from
            ' 4 to 5 and Rows(3) and Rows(4) are deleted. Delete only marks a stored row, which
            ' stays in the collection, so the indexes stay valid during the loop.
            If NumLin < lNumReg Then
                For i As Integer = NumLin + 1 To lNumReg
                    dSet.Tables("Detalles").Rows(i - 1).Delete()
                Next
            End If
            ' A single Update sends the overwrites, inserts and deletes for the lines.
            dAdapD.Update(dSet, "Detalles")

            ' Receipts are touched only when the due-date box is checked or the invoice was
            ' renumbered. In the renumber-only case, existing receipts get only their Numero
            ' rewritten.
            If chkVtos.Checked Or (num_ant <> numero) Then
                sSql = "SELECT * FROM Recibos WHERE Fra_Id=" & mregFra.Fra_Id
                dAdapR = New OleDbDataAdapter(sSql, ConexionConBD)
                dAdapR.SelectCommand.Transaction = dTran
                bdCmdR = New OleDbCommandBuilder(dAdapR)
                dAdapR.UpdateCommand = bdCmdR.GetUpdateCommand
                dAdapR.InsertCommand = bdCmdR.GetInsertCommand
                dAdapR.DeleteCommand = bdCmdR.GetDeleteCommand
                dAdapR.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dAdapR.FillSchema(dSet, SchemaType.Source, "Recibos")
                dAdapR.Fill(dSet, "Recibos")

                lNumLin = dgvVtos.RowCount
                lNumReg = dSet.Tables("Recibos").Rows.Count

                NumLin = 0
                Dim regR As DataRow

                For i As Integer = 0 To lNumLin - 1
                    If NumLin <= lNumReg - 1 Then
                        ' A row whose ImpVto is zero or less is skipped and uses up no stored
                        ' receipt.
                        If dgvVtos("ImpVto", i).Value > 0 Then
                            regR = dSet.Tables("Recibos").Rows(NumLin)
                            ' The receipt number is "FRA " followed by the invoice number padded
                            ' to four digits, so 42 gives "FRA 0042".
                            regR("Numero") = ValString("FRA " & Format(mregFra.numero, "0000"), 0, Nothing)
                            If chkVtos.Checked Then
                                regR("Cl_Id") = mregFra.Cl_Id
                                regR("Fra_Id") = mregFra.Fra_Id
                                regR("Importe") = dgvVtos("ImpVto", i).Value
                                regR("Lugar") = regEmp.Poblacion
                                regR("Fecha") = mregFra.fecha
                                regR("Vto") = dgvVtos("FechaVto", i).Value
                                regR("NPlazo") = dgvVtos("NPlazo", i).Value
                                regR("TPlazo") = dgvVtos("TPlazo", i).Value
                                regR("ER_Id") = 1
                            End If
                            ' Each receipt is sent as soon as it is filled, and AcceptChanges then
                            ' marks every table in dSet as unchanged.
                            dAdapR.Update(dSet, "Recibos")
                            dSet.AcceptChanges()
                            regR = Nothing
                            NumLin += 1
                        End If
                    Else
                        ' A new receipt is added only when the due dates are regenerated; with the
                        ' box unchecked it would carry nothing but its Numero.
                        If dgvVtos("ImpVto", i).Value > 0 And chkVtos.Checked Then
                            regR = dSet.Tables("Recibos").NewRow
                            regR("Numero") = ValString("FRA " & Format(mregFra.numero, "0000"), 0, Nothing)
                            If chkVtos.Checked Then
                                regR("Cl_Id") = mregFra.Cl_Id
                                regR("Fra_Id") = mregFra.Fra_Id
                                regR("Importe") = dgvVtos("ImpVto", i).Value
                                regR("Lugar") = regEmp.Poblacion
                                regR("Fecha") = mregFra.fecha
                                regR("Vto") = dgvVtos("FechaVto", i).Value
                                regR("NPlazo") = dgvVtos("NPlazo", i).Value
                                regR("TPlazo") = dgvVtos("TPlazo", i).Value
                                regR("ER_Id") = 1
                            End If
                            dSet.Tables("Recibos").Rows.Add(regR)
                            dAdapR.Update(dSet, "Recibos")
                            dSet.AcceptChanges()
                            regR = Nothing
                            NumLin += 1
                        End If
                    End If
                Next i
                ' Stored receipts beyond those written are deleted, as with the lines. This also
                ' happens when only the number changed and the grid holds fewer positive amounts
                ' than there are stored receipts.
                If NumLin < lNumReg Then
                    For i As Integer = NumLin + 1 To lNumReg
                        dSet.Tables("Recibos").Rows(i - 1).Delete()
                    Next
                End If
                dAdapR.Update(dSet, "Recibos")
            End If

            ' Commit is reached only when every step above succeeded, and clearing mFichaChange
            ' then marks the form as saved.
            dTran.Commit()

            mFichaChange = False

        Catch ex As Exception
            ' After a failure the rollback leaves the stored invoice as it was, so the number it
            ' had before this save comes back, and a new invoice gets its Fra_Id 0 again. Without
            ' an open connection there is no transaction to roll back.
            mregFra.numero = num_ant
            If num_ant = 0 Then mregFra.Fra_Id = 0
            If Not IsNothing(dTran) Then dTran.Rollback()
            MsgBox(ex.Message)
        End Try
' Refusals jump here past Commit. Each one comes before any Update, so nothing has been written
' through the transaction.
TerminarConDB:
        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        ' Objects not created on the path taken are still Nothing here, so only the ones that
        ' exist are disposed.
        Try
            dSet.Tables.Clear()
            dSet.Dispose()
            If Not IsNothing(bdCmd) Then bdCmd.Dispose()
            If Not IsNothing(bdCmdD) Then bdCmdD.Dispose()
            If Not IsNothing(bdCmdR) Then bdCmdR.Dispose()

            If Not IsNothing(dAdap) Then dAdap.Dispose()
            If Not IsNothing(dAdapD) Then dAdapD.Dispose()
            If Not IsNothing(dAdapR) Then dAdapR.Dispose()
            If Not IsNothing(dTran) Then dTran.Dispose()
        Catch ex As Exception
        End Try

    End Sub

End Class
