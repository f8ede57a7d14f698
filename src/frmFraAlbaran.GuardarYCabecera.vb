' Saves an albaran and its detail lines from the form into the Albaranes and Detalles tables
' within a single OleDb transaction, and handles keystrokes in the header fields. GuardarAlbaran
' validates the header and keeps the date between those of the neighbouring numbers. It then
' inserts or updates the Albaranes row, reads back its Alb_Id by number, and rewrites the Detalles
' rows from the dgvDetalles grid before committing. The key handlers set mFichaChange whenever a
' header box is typed in, and only a committed save clears it. Pressing Enter in the number box
' opens the typed albaran or starts a new one.
Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

#Region "Visualizar Albaran"
    ''' <summary>
    ''' Every refusal or failure inside the Try sets mregAlb.numero to 0, and the test at the end
    ''' uses numero &gt; 0 to decide whether the linked invoice is refreshed, so any new exit path
    ''' must keep that convention. The checks before the Try simply return with nothing opened.
    ''' </summary>
    Private Sub GuardarAlbaran()

        Dim aComAlb As OleDb.OleDbCommandBuilder, aComDet As OleDb.OleDbCommandBuilder
        Dim aDaAlb As OleDb.OleDbDataAdapter, aDaDet As OleDb.OleDbDataAdapter
        Dim dts As DataSet
        Dim aTrans As OleDb.OleDbTransaction

        Dim sSql As String
        Dim mAlb As Long, mAlbNumero As Long, RegistrosAlb As Integer
        Dim nextFecha As Date, FecLimite As Date, cmd As OleDb.OleDbCommand
        Dim rowAlb As DataRow
        Dim i As Integer, n As Integer, vRowsCount As Integer, vLineas As Integer
        ' Keeps the id held on entry so the catch block can restore it after the lookup further
        ' down overwrites mregAlb.Alb_Id.
        Dim AlbIdAnt As Long = mregAlb.Alb_Id

        '.. Comprobar : que exista el albaran y el cliente
        mAlbNumero = ValCDbl(txtNumFra.Text)
        ' Whatever the box holds, a number that converts to 0 is refused before the database is
        ' touched.
        If mAlbNumero = 0 Then
            MsgBox("Numero de Albaran no valido.")
            Exit Sub
        End If
        If mregCli.Cl_Id = 0 Then
            MsgBox("No hay Cliente seleccionado.")
            Exit Sub
        End If
        If mregAlb.FP_Id = 0 Then
            MsgBox("No hay Forma de Pago seleccionada.")
            Exit Sub
        End If
        '.. Si el Cliente es Recargo o ex.. de Iva Asignar el IVA por defecto
        If mregAlb.RIva_Id = 3 Then
            For i = 0 To dgvDetalles.RowCount - 1
                If ValCDbl(dgvDetalles.Item("Iva_Id", i).Value) > 0 Then
                    dgvDetalles.Item("Iva_Id", i).Value = regIvadef.Iva_Id
                    dgvDetalles.Item("Iva", i).Value = regIvadef.Iva
                End If
            Next
            Recalcular()
        End If
        '.. Grabar los datos en la tabla
        Try

            dts = New DataSet()
            If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()

            ' Every command below is given this transaction, because OleDb refuses to run a
            ' command on a connection with a pending transaction unless the command carries it.
            aTrans = ConexionConBD.BeginTransaction()

            ' Demo mode refuses the save once the table already holds five or more albaranes
            ' (count > 4). An error while counting is swallowed and the save goes on.
            If gProgramaDemo = True Then
                Try
                    sSql = "SELECT COUNT(Alb_Id) FROM Albaranes"
                    cmd = New OleDb.OleDbCommand(sSql, ConexionConBD)
                    cmd.Transaction = aTrans
                    RegistrosAlb = CLng(cmd.ExecuteScalar)
                    cmd.Dispose()
                    If RegistrosAlb > 4 Then
                        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()
                        dts.Dispose()
                        sSql = "Este es un Programa Demostración." & vbCrLf & vbCrLf
                        sSql = sSql & "Está limitado a poder Grabar solo 5 Albaranes."
                        MsgBox(sSql)
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try
            End If

            '... Comprobar entre que Fecha ha de estar la ficha de Albaran
            FecLimite = DateSerial(Now.Year, 1, 1)
            nextFecha = DateSerial(Now.Year, 12, 31)
            mregAlb.fecha = ValCDate(txtFechaFra.Text, "E", Now.Date)

            ' The earliest date among higher numbers is the upper bound. Example: saving number 10
            ' dated 5 March is refused when number 11 is dated 2 March.
            sSql = "SELECT Min(Fecha) AS MaxFecha FROM Albaranes WHERE Numero > " & mAlbNumero
            cmd = New OleDb.OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = aTrans
            Try
                nextFecha = cmd.ExecuteScalar
            Catch ex As Exception
            End Try
            If mregAlb.fecha > nextFecha Then
                MsgBox("Error : La fecha es posterior a la fecha del siguiente Albaran.")
                mregAlb.numero = 0
                GoTo salirTransaccion
            End If
            '... Comprobar que la Fecha no sea anterior a la Fecha Mayor del resto de las Facturas
            cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Albaranes WHERE Numero < " & mAlbNumero
            Try
                FecLimite = CDate(cmd.ExecuteScalar)
            Catch ex As Exception
            End Try
            cmd.Dispose()
            If mregAlb.fecha < FecLimite Then
                MsgBox("Error : La fecha es anterior a la fecha del Albaran anterior.")
                mregAlb.numero = 0
                GoTo salirTransaccion
            End If

            '... Comprobar que no hay ya grabado un albaran con el mismo numero
            sSql = "SELECT count(Alb_Id) FROM Albaranes WHERE Numero = " & mAlbNumero
            cmd = New OleDb.OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = aTrans
            RegistrosAlb = CLng(cmd.ExecuteScalar)
            cmd.Dispose()

            mregAlb.numero = mAlbNumero
            mregAlb.Cl_Id = mregCli.Cl_Id
            mregAlb.base = tBase
            mregAlb.CuotaIVA = tIva
            mregAlb.Importe = tImporte
            mregAlb.ObservAlb = ValString(txtObservAlbaranInt.Text, 255)
            mregAlb.ObservAlbImpr = ValString(txtObservAlbaranImp.Text, 255)
            mregAlb.ObservFra = ValString(txtObservFacturaImp.Text, 255)

            '... Grabar los datos del Albaran
            sSql = "SELECT * FROM Albaranes WHERE Alb_Id = " & mregAlb.Alb_Id
            aDaAlb = New OleDb.OleDbDataAdapter(sSql, ConexionConBD)
            aDaAlb.SelectCommand.Transaction = aTrans

            aComAlb = New OleDb.OleDbCommandBuilder(aDaAlb)
            aDaAlb.UpdateCommand = aComAlb.GetUpdateCommand()
            aDaAlb.InsertCommand = aComAlb.GetInsertCommand()
            aDaAlb.DeleteCommand = aComAlb.GetDeleteCommand()
            aDaAlb.MissingSchemaAction = MissingSchemaAction.AddWithKey

            aDaAlb.FillSchema(dts, SchemaType.Source, "Albaranes")
            aDaAlb.Fill(dts, "Albaranes")
            If mregAlb.Alb_Id = 0 Then

                '.. Nuevo Albaran
                If RegistrosAlb > 0 Then
                    MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe un Albaran con ese Numero.")
                    mregAlb.numero = 0
                    GoTo salirTransaccion
                End If

                rowAlb = dts.Tables("Albaranes").NewRow()
                rowAlb("Numero") = mregAlb.numero
                rowAlb("Fecha") = mregAlb.fecha
                rowAlb("Cl_Id") = mregAlb.Cl_Id
                rowAlb("Base") = mregAlb.base
                rowAlb("IVA") = mregAlb.Iva
                rowAlb("CuotaIVA") = mregAlb.CuotaIVA
                rowAlb("Importe") = mregAlb.Importe
                rowAlb("FP_Id") = mregAlb.FP_Id
                rowAlb("RIva_Id") = mregAlb.RIva_Id
                rowAlb("ObservAlb") = mregAlb.ObservAlb
                rowAlb("ObservAlbImpr") = mregAlb.ObservAlbImpr
                rowAlb("ObservFra") = mregAlb.ObservFra
                rowAlb("FraNum") = 0

                dts.Tables("Albaranes").Rows.Add(rowAlb)
                aDaAlb.Update(dts, "Albaranes")
                dts.AcceptChanges()

                aDaAlb.Fill(dts, "Albaranes")
                rowAlb = Nothing

            Else

                '... Albaran ya en BB.DD.
                ' mAlb is the number the note has in the database (a refused save leaves
                ' mregAlb.numero at 0); comparing it with the typed number detects a renumbering.
                mAlb = dts.Tables("Albaranes").Rows(0)("Numero")
                ' If the number is unchanged, the stored row is updated directly. If it differs,
                ' the new number must be free and the user must confirm before the row is
                ' rewritten.
                If mAlb = mAlbNumero Then

                    '.. El albaran no cambia de Numero
                    rowAlb = dts.Tables("Albaranes").Rows(0)
                    rowAlb("Numero") = mregAlb.numero
                    rowAlb("Fecha") = mregAlb.fecha
                    rowAlb("Cl_Id") = mregAlb.Cl_Id
                    rowAlb("Base") = mregAlb.base
                    rowAlb("IVA") = mregAlb.Iva
                    rowAlb("CuotaIVA") = mregAlb.CuotaIVA
                    rowAlb("Importe") = mregAlb.Importe
                    rowAlb("FP_Id") = mregAlb.FP_Id
                    rowAlb("RIva_Id") = mregAlb.RIva_Id
                    rowAlb("ObservAlb") = mregAlb.ObservAlb
                    rowAlb("ObservAlbImpr") = mregAlb.ObservAlbImpr
                    rowAlb("ObservFra") = mregAlb.ObservFra
                    If mregAlb.Alb_Id = 0 Then
                        rowAlb("FraNum") = 0
                    End If

                    aDaAlb.Update(dts, "Albaranes")
                    dts.AcceptChanges()
                    aDaAlb.Fill(dts, "Albaranes")
                    rowAlb = Nothing

                Else

                    '.. Guardando un Albaran con distinto numero
                    '¿ Ya existe ?
                    If RegistrosAlb > 0 Then
                        MsgBox("No se pueden Grabar los datos." & vbCrLf & vbCrLf & "Ya existe un Albaran con ese Numero.")
                        mregAlb.numero = 0
                        GoTo salirTransaccion
                    End If

                    '... No existe -> OK
                    If MsgBox("Se ha cambiado el Numero del Albaran." & vbCrLf & vbCrLf & _
                              "¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        mregAlb.numero = 0
                        GoTo salirTransaccion
                    End If

                    rowAlb = dts.Tables("Albaranes").Rows(0)
                    rowAlb("Numero") = mregAlb.numero
                    rowAlb("Fecha") = mregAlb.fecha
                    rowAlb("Cl_Id") = mregAlb.Cl_Id
                    rowAlb("Base") = mregAlb.base
                    rowAlb("IVA") = mregAlb.Iva
                    rowAlb("CuotaIVA") = mregAlb.CuotaIVA
                    rowAlb("Importe") = mregAlb.Importe
                    rowAlb("FP_Id") = mregAlb.FP_Id
                    rowAlb("RIva_Id") = mregAlb.RIva_Id
                    rowAlb("ObservAlb") = mregAlb.ObservAlb
                    rowAlb("ObservAlbImpr") = mregAlb.ObservAlbImpr
                    rowAlb("ObservFra") = mregAlb.ObservFra
                    If mregAlb.Alb_Id = 0 Then
                        rowAlb("FraNum") = 0
                    End If

                    aDaAlb.Update(dts, "Albaranes")
                    dts.AcceptChanges()
                    aDaAlb.Fill(dts, "Albaranes")
                    rowAlb = Nothing

                End If
            End If

            '... Guardando los Detalles del Albaran
            sSql = "SELECT Alb_Id FROM Albaranes WHERE Numero = " & mAlbNumero
            cmd = New OleDb.OleDbCommand(sSql, ConexionConBD)
            cmd.Transaction = aTrans

            mregAlb.Alb_Id = CLng(cmd.ExecuteScalar)
            cmd.Dispose()

            sSql = "SELECT * FROM Detalles WHERE Alb_Id = " & mregAlb.Alb_Id
            aDaDet = New OleDb.OleDbDataAdapter(sSql, ConexionConBD)
            aDaDet.SelectCommand.Transaction = aTrans

            aComDet = New OleDb.OleDbCommandBuilder(aDaDet)
            aDaDet.UpdateCommand = aComDet.GetUpdateCommand()
            aDaDet.InsertCommand = aComDet.GetInsertCommand()
            aDaDet.DeleteCommand = aComDet.GetDeleteCommand()
            aDaDet.MissingSchemaAction = MissingSchemaAction.AddWithKey

            aDaDet.FillSchema(dts, SchemaType.Source, "Detalles")
            aDaDet.Fill(dts, "Detalles")

            ' vLineas counts every grid row. Rows with an empty Concepto are skipped, so i ends up
            ' counting only the lines actually saved.
            vLineas = dgvDetalles.RowCount

            vRowsCount = dts.Tables("Detalles").Rows.Count

            ' Stored detail rows are reused in order and overwritten, and extra grid lines become
            ' new rows. LineaAlb is renumbered 1, 2, 3... over the saved lines. Example: with 3
            ' stored rows and 4 non-empty grid lines, rows 0-2 are overwritten and a fourth is
            ' added.
            i = 0 'contador de Detalles
            For n = 0 To vLineas - 1

                If i <= vRowsCount - 1 Then
                    If dgvDetalles.Item("Concepto", n).Value <> "" Then
                        rowAlb = dts.Tables("Detalles").Rows(i)
                        rowAlb("LineaAlb") = i + 1
                        rowAlb("Doc") = dgvDetalles.Item("Doc", n).Value
                        rowAlb("Fam_Id") = dgvDetalles.Item("Fam_Id", n).Value
                        rowAlb("Prod_Id") = dgvDetalles.Item("Prod_Id", n).Value
                        rowAlb("Concepto") = dgvDetalles.Item("Concepto", n).Value
                        rowAlb("Unidades") = ValCDbl(dgvDetalles.Item("Unidades", n).Value)
                        rowAlb("Precio") = ValCDbl(dgvDetalles.Item("Precio", n).Value)
                        rowAlb("Dto") = ValCDbl(dgvDetalles.Item("Dto", n).Value)
                        rowAlb("Importe") = ValCDbl(dgvDetalles.Item("Importe", n).Value)
                        ' A line without a rate is stored with the default rate's id.
                        If ValCDbl(dgvDetalles.Item("Iva_Id", n).Value) = 0 Then
                            rowAlb("Iva_Id") = regIvadef.Iva_Id
                        Else
                            rowAlb("Iva_Id") = ValCDbl(dgvDetalles.Item("Iva_Id", n).Value)
                        End If
                        rowAlb("Alb_Id") = mregAlb.Alb_Id
                        rowAlb = Nothing
                        i = i + 1
                    End If
                Else
                    If dgvDetalles.Item("Concepto", n).Value <> "" Then
                        rowAlb = dts.Tables("Detalles").NewRow()
                        rowAlb("LineaAlb") = i + 1
                        rowAlb("Doc") = dgvDetalles.Item("Doc", n).Value
                        rowAlb("Fam_Id") = dgvDetalles.Item("Fam_Id", n).Value
                        rowAlb("Prod_Id") = dgvDetalles.Item("Prod_Id", n).Value
                        rowAlb("Concepto") = dgvDetalles.Item("Concepto", n).Value
                        rowAlb("Unidades") = ValCDbl(dgvDetalles.Item("Unidades", n).Value)
                        rowAlb("Precio") = ValCDbl(dgvDetalles.Item("Precio", n).Value)
                        rowAlb("Dto") = ValCDbl(dgvDetalles.Item("Dto", n).Value)
                        rowAlb("Importe") = ValCDbl(dgvDetalles.Item("Importe", n).Value)
                        If ValCDbl(dgvDetalles.Item("Iva_Id", n).Value) = 0 Then
                            rowAlb("Iva_Id") = regIvadef.Iva_Id
                        Else
                            rowAlb("Iva_Id") = ValCDbl(dgvDetalles.Item("Iva_Id", n).Value)
                        End If
                        rowAlb("Alb_Id") = mregAlb.Alb_Id
                        dts.Tables("Detalles").Rows.Add(rowAlb)
                        rowAlb = Nothing
                        i = i + 1
                    End If

                End If
            Next

            'lineas del dataset no usadas se borran
            If i < vRowsCount Then
                For n = i + 1 To vRowsCount
                    dts.Tables("Detalles").Rows.Item(n - 1).Delete()
                Next
            End If

            ' One Update sends the changes, inserts and deletes for Detalles. The albaran and its
            ' lines only become permanent together at the commit.
            aDaDet.Update(dts, "Detalles")

            aTrans.Commit()
            ' The form counts as unchanged only after a successful commit.
            mFichaChange = False

        Catch ex As Exception
            mregAlb.numero = 0
            ' Any failure undoes both the note and its lines, so the note keeps the id it had
            ' before this save. With no connection there is no transaction to undo.
            mregAlb.Alb_Id = AlbIdAnt
            If Not IsNothing(aTrans) Then aTrans.Rollback()
            MsgBox(ex.Message)
        End Try
' Refusals jump here without committing. Closing the connection then discards the pending
' transaction, so nothing from that attempt is kept.
salirTransaccion:

        If ConexionConBD.State = ConnectionState.Open Then ConexionConBD.Close()

        ' Errors are absorbed here because early exits leave some of these objects never created.
        Try
            dts.Tables.Clear()
            dts.Dispose()

            aComAlb.Dispose()
            aComDet.Dispose()

            aDaAlb.Dispose()
            aDaDet.Dispose()

            aTrans.Dispose()
        Catch ex As Exception
        End Try

        ' numero above zero means the save went through, and FraNum above zero marks an albaran
        ' already invoiced, so FacturarAlbaran is run again. The only difference between the two
        ' calls is the seventh argument, which carries the user's answer about the due dates.
        If mregAlb.numero > 0 And mregAlb.FraNum > 0 Then
            If MsgBox("El Albaran ya está Facturado. Se Actualizaran los Datos de la Factura." & vbCrLf & vbCrLf & _
                      "¿Desea modificar los vencimientos?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                FacturarAlbaran(mregAlb.numero, 0, FechaFra.FechaAlbaran, mregAlb.fecha, False, False, True, True)
            Else
                FacturarAlbaran(mregAlb.numero, 0, FechaFra.FechaAlbaran, mregAlb.fecha, False, False, False, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' KeyDown fires before KeyPress, so any key, Enter included, marks both the form and the
    ''' number as changed.
    ''' </summary>
    Private Sub txtNumFra_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFra.KeyDown
        mFichaChange = True
        mNumFraChange = True
    End Sub

    ''' <summary>
    ''' On Enter, a number above zero is loaded and anything else starts a new albaran. Other keys
    ''' mark the form changed and are filtered to digits and backspace.
    ''' </summary>
    Private Sub txtNumFra_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFra.KeyPress
        Dim mAlb As Long
        Dim validos As String
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            If mNumFraChange = True Then
                mAlb = ValCDbl(txtNumFra.Text)
                If mAlb > 0 Then
                    ' DoEvents lets pending window messages run before the wait message is shown
                    ' and the load starts.
                    Application.DoEvents()
                    My.Forms.frmFraMensaje.lblMensaje.Text = "Abriendo el Albaran numero : " & mAlb.ToString & vbCrLf & vbCrLf & "¡Espere por favor!"
                    My.Forms.frmFraMensaje.Show()

                    AbrirAlbaran(mAlb)
                    ' NuevoAlbaran runs only when mAlb is 0 after the call to AbrirAlbaran.
                    If mAlb = 0 Then NuevoAlbaran()

                    My.Forms.frmFraMensaje.Close()
                Else
                    NuevoAlbaran()
                End If
                mNumFraChange = False
                ' Marking the key handled keeps the Enter character out of the box.
                e.Handled = True
                Exit Sub
            End If
        End If
        mFichaChange = True
        mNumFraChange = True
        ' Backspace passes through. Any other typed character that is not a digit is discarded.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        Else
            validos = "1234567890"
            If validos.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same filter applies here with the slash also allowed. Enter clears the selection and
    ''' rewrites the text through ValCDate, with today's date passed as the third argument.
    ''' </summary>
    Private Sub txtFechaFra_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFra.KeyPress
        Dim validos As String
        mFichaChange = True
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
        Else
            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                txtFechaFra.SelectionLength = 0
                'para formato fecha local (por defecto)
                '   el valor e debe pasarse asi : "e" en minúscula
                'para formato fecha dd/mm/yyyy
                '   el valor e debe pasarse asi : "f" en minúscula
                txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", Now.Date)
                e.Handled = True
            Else
                validos = "1234567890/"
                If validos.IndexOf(e.KeyChar) = -1 Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box reformats the text the same way, so the date is normalized even without
    ''' pressing Enter.
    ''' </summary>
    Private Sub txtFechaFra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFra.LostFocus
        txtFechaFra.SelectionLength = 0
        txtFechaFra.Text = ValCDate(txtFechaFra.Text, "e", Now.Date)
    End Sub

    ''' <summary>
    ''' Clearing the selection after each click leaves this grid with no highlighted cell.
    ''' </summary>
    Private Sub dgvIvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvIvas.MouseUp
        dgvIvas.ClearSelection()
    End Sub

    ''' <summary>
    ''' Same as for dgvIvas: the due-date grid keeps no highlighted cell after a click.
    ''' </summary>
    Private Sub dgvVtos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvVtos.MouseUp
        dgvVtos.ClearSelection()
    End Sub

    ''' <summary>
    ''' Typing in any observation box marks the form changed. GuardarAlbaran clears the flag only
    ''' after it commits.
    ''' </summary>
    Private Sub txtObservCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservCliente.KeyPress
        mFichaChange = True
    End Sub
    Private Sub txtObservAlbaranInt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservAlbaranInt.KeyPress
        mFichaChange = True
    End Sub
    Private Sub txtObservAlbaranImp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservAlbaranImp.KeyPress
        mFichaChange = True
    End Sub
    Private Sub txtObservFacturaImp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservFacturaImp.KeyPress
        mFichaChange = True
    End Sub
#End Region

End Class
