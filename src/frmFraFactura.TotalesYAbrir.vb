' Computes the invoice totals and loads or resets the invoice form. Recalcular reads the Importe
' and Iva_Id cells of dgvDetalles, adds per-rate sums into LIva and the form totals tBase, tIva
' and tImporte, then fills the labels, dgvIvas and, when chkVtos is checked, a new set of due
' dates in dgvVtos. AbrirFactura runs a chain of queries over the shared ConexionConBD and one
' reused DataSet: Facturas, FP, Clientes, Detalles, Recibos and Albaranes. Each query uses ids
' read by the earlier ones, and the results fill mregFra, mregFP, mregCli and the grids.
' NuevaFactura proposes the next number and date and resets the same state. Both AbrirFactura and
' NuevaFactura end by clearing mFichaChange and mNumFraChange.
Imports System.Data.OleDb

Partial Public Class frmFraFactura
    Inherits System.Windows.Forms.Form


#Region "Calcular Importes"
    ''' <summary>
    ''' Rebuilds every total from the grid contents alone, so it can be called again after any edit.
    ''' The per-rate accumulators in LIva and the form totals are zeroed first, and nothing from a
    ''' previous call carries over.
    ''' </summary>
    Private Sub Recalcular()
        Dim nBase, nTotal, nCuota, nRec, nImporte As Double
        Dim fila As DataGridViewRow
        Dim i As Integer
        nBase = 0.0
        nTotal = 0.0
        nCuota = 0.0

        tBase = 0.0
        tIva = 0.0
        tImporte = 0

        For i = 0 To UBound(LIva)
            LIva(i).base = 0.0
            LIva(i).civa = 0.0
            LIva(i).crec = 0.0
        Next

        Try

            For Each fila In dgvDetalles.Rows
                ' Each line's base is its Importe cell as passed through FormatNum with 2. Lines
                ' with no Iva_Id, or an Iva_Id of 0, contribute a base but no tax, so their total
                ' equals their base.
                nImporte = ValCDbl(fila.Cells("Importe").Value)

                Dim nIva As Double = ValCDbl(fila.Cells("Iva_Id").Value)
                nBase = FormatNum(nImporte, 2)
                nCuota = 0.0


                If nIva > 0 Then
                    ' The line is matched against each LIva entry by Iva_Id. For example, Importe
                    ' 100 at an Iva of 21 gives a cuota of 21 added to that entry's civa. If
                    ' mregFra.RIva_Id is 2 and Rec is 5.2, 5.2 also goes to crec, and the line
                    ' total becomes 126.2.
                    For i = 0 To UBound(LIva)
                        If nIva = LIva(i).Iva_Id Then
                            nCuota = nBase * LIva(i).Iva / 100
                            nCuota = FormatNum(nCuota, 2)
                            LIva(i).base += nBase
                            LIva(i).civa += nCuota
                            If mregFra.RIva_Id = 2 Then
                                nRec = FormatNum(nBase * LIva(i).Rec / 100, 2)
                                LIva(i).crec += nRec
                                ' The Rec amount is kept apart in LIva(i).crec but merged into
                                ' nCuota, so tIva and lblIva include it, while the civa shown in
                                ' dgvIvas does not.
                                nCuota += nRec
                            End If
                        End If
                    Next
                End If

                nTotal = nBase + nCuota
                nTotal = FormatNum(nTotal, 2)

                tBase += nBase
                tIva += nCuota
                tImporte += nTotal

            Next

        Catch ex As Exception
        End Try

        tBase = FormatNum(tBase, 2)
        tIva = FormatNum(tIva, 2)
        tImporte = FormatNum(tImporte, 2)

        lblBaseImponible.Text = Format(tBase, "#,##0.00")
        lblIva.Text = Format(tIva, "#,##0.00")
        lblTotalFra.Text = Format(tImporte, "#,##0.00")


        ' Only rates that received a nonzero base get a row in dgvIvas. j tracks the row just
        ' added because it can lag behind i.
        Dim j As Integer = -1
        dgvIvas.Rows.Clear()
        For i = 0 To UBound(LIva)
            If LIva(i).base <> 0.0 Then
                dgvIvas.Rows.Add()
                j += 1
                dgvIvas("Base", j).Value = LIva(i).base
                dgvIvas("Iva", j).Value = LIva(i).Iva
                dgvIvas("cIva", j).Value = LIva(i).civa
                dgvIvas("Rec", j).Value = LIva(i).Rec
                dgvIvas("cRec", j).Value = LIva(i).crec

            End If
        Next

        dgvIvas.ClearSelection()

        ' Due dates are regenerated only when chkVtos is checked. AbrirFactura unchecks it before
        ' calling this method, so the stored Recibos it loads afterwards are not overwritten.
        If chkVtos.Checked = True Then
            dgvVtos.Rows.Clear()

            If tImporte <> 0.0 Then
                ' A zero FP_Id falls back to the default payment form regFPdef. That choice is
                ' also written into mregFra.FP_Id and txtFP so it will be kept with the invoice.
                If mregFP.FP_Id = 0 Then
                    mregFP.FP_Id = regFPdef.FP_Id
                    mregFP.Nombre = regFPdef.Nombre
                    mregFP.Plazos = regFPdef.Plazos
                    mregFP.PDias = regFPdef.PDias
                    mregFP.MDias = regFPdef.MDias
                    mregFP.DM = regFPdef.DM
                    mregFra.FP_Id = regFPdef.FP_Id
                    txtFP.Text = regFPdef.Nombre
                End If

                Dim f As Date

                f = CDate(txtFechaFra.Text)

                ' DM is passed to DateAdd as the interval string. The first due date is the
                ' invoice date plus PDias of that interval, and each later one adds MDias.
                f = DateAdd(mregFP.DM, mregFP.PDias, f)

                Dim iVto As Double
                Dim sVto As Double = 0.0
                iVto = tImporte / mregFP.Plazos
                iVto = FormatNum(iVto, 2)
                dgvVtos.RowCount = mregFP.Plazos
                For i = 0 To mregFP.Plazos - 1

                    dgvVtos("NPlazo", i).Value = i + 1
                    dgvVtos("TPlazo", i).Value = mregFP.Plazos
                    ' The last instalment takes whatever remains, so the instalments add up
                    ' exactly to tImporte. For example, with 100 over 3 plazos, if FormatNum
                    ' yields 33.33 for the first two, the third gets 100 - 66.66 = 33.34.
                    If i = mregFP.Plazos - 1 Then
                        iVto = tImporte - sVto
                    End If
                    sVto += iVto

                    dgvVtos("ImpVto", i).Value = iVto
                    dgvVtos("FechaVto", i).Value = f
                    f = DateAdd(mregFP.DM, mregFP.MDias, f)
                Next
                dgvVtos.ClearSelection()
            End If

        End If
    End Sub


#End Region

    Private Sub btnFechaFra_Click(sender As System.Object, e As System.EventArgs) Handles btnFechaFra.Click
        ' Setting the date marks the record as changed. The load and reset routines below clear
        ' the same flag.
        txtFechaFra.Text = Now.Date
        mFichaChange = True
    End Sub


    ''' <summary>
    ''' numFactura is ByRef because it is set to 0 when no invoice has that number. In that case
    ''' Exit Try skips every later query, but the connection close and flag reset at the end still
    ''' run.
    ''' </summary>
    Private Sub AbrirFactura(ByRef numFactura As Long)
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim st As String
        Dim reg As DataRow
        Dim i As Integer
        Try
            ds = New DataSet

            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If

            st = "SELECT * FROM Facturas WHERE Numero = " & numFactura

            da = New OleDbDataAdapter(st, ConexionConBD)

            ' AddWithKey with FillSchema brings in the table's key information before Fill.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source)
            da.Fill(ds, "Facturas")


            If ds.Tables("Facturas").Rows.Count = 0 Then
                'no hay registros en la tabla
                numFactura = 0
                Exit Try
            End If

            reg = ds.Tables("Facturas").Rows(0)
            mregFra.Fra_Id = CLng(reg.Item("Fra_Id"))
            mregFra.numero = CLng(reg.Item("Numero"))
            mregFra.fecha = CDate(reg.Item("Fecha"))

            mregFra.Cl_Id = CLng(reg.Item("Cl_Id"))

            mregFra.ObservFra = ValString(reg.Item("ObservFra"))
            mregFra.ObservFraImpr = ValString(reg.Item("ObservFraImpr"))

            mregFra.FP_Id = CLng(reg.Item("FP_Id"))

            mregFra.RIva_Id = CLng(reg.Item("RIva_Id"))

            reg = Nothing

            txtNumFra.Text = Format(mregFra.numero, "0000")
            txtFechaFra.Text = CStr(mregFra.fecha)

            txtObservFacturaInt.Text = mregFra.ObservFra
            txtObservFacturaImp.Text = mregFra.ObservFraImpr

            ' The single DataSet is reused for each query. Clearing its tables keeps table names
            ' from colliding with the next FillSchema.
            Try
                ds.Tables.Clear()
                da.Dispose()
            Catch ex As Exception
            End Try


            st = "SELECT * FROM FP WHERE FP_Id = " & mregFra.FP_Id

            da = New OleDbDataAdapter(st, ConexionConBD)

            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source, "FP")
            da.Fill(ds, "FP")

            ' If the invoice's FP_Id is not found in FP, the default payment form is loaded into
            ' mregFP. mregFra.FP_Id keeps the value read from the invoice.
            If ds.Tables("FP").Rows.Count = 0 Then

                mregFP.FP_Id = regFPdef.FP_Id
                mregFP.Nombre = regFPdef.Nombre
                mregFP.Plazos = regFPdef.Plazos
                mregFP.PDias = regFPdef.PDias
                mregFP.MDias = regFPdef.MDias
                mregFP.DM = regFPdef.DM

            Else
                reg = ds.Tables("FP").Rows(0)
                mregFP.FP_Id = CLng(reg.Item("FP_Id"))
                mregFP.Nombre = CStr(reg.Item("Nombre"))
                mregFP.Plazos = CInt(reg.Item("Plazos"))
                mregFP.PDias = CInt(reg.Item("PDias"))
                mregFP.MDias = CInt(reg.Item("MDias"))
                mregFP.DM = CStr(reg.Item("DM"))
                reg = Nothing

            End If


            txtFP.Text = mregFP.Nombre




            Try
                ds.Tables.Clear()
                da.Dispose()

            Catch ex As Exception

            End Try

            st = "SELECT * FROM Clientes WHERE Cl_Id = " & mregFra.Cl_Id

            da = New OleDbDataAdapter(st, ConexionConBD)

            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source)
            da.Fill(ds, "Clientes")

            ' Rows(0) raises if the client row is missing. The outer Catch then shows the message,
            ' and the remaining tables are not loaded.
            reg = ds.Tables("Clientes").Rows(0)
            mregCli.Cl_Id = CLng(reg.Item("Cl_Id"))
            mregCli.Codigo = CStr(reg.Item("Codigo"))
            mregCli.Nombre = CStr(reg.Item("Nombre"))
            mregCli.Direccion = CStr(reg.Item("Direccion"))
            mregCli.Poblacion = CStr(reg.Item("Poblacion"))
            mregCli.CodPostal = CStr(reg.Item("CodPostal"))
            mregCli.Provincia = CStr(reg.Item("Provincia"))
            mregCli.NIF = CStr(reg.Item("NIF"))
            mregCli.Banco = CStr(reg.Item("Banco"))
            mregCli.BIC = ValString(reg.Item("BIC"))
            mregCli.IBAN = ValString(reg.Item("IBAN"))
            mregCli.ObservInt = ValString(reg.Item("ObservInt"))
            reg = Nothing

            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Nombre
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtBanco.Text = mregCli.Banco
            txtBIC.Text = mregCli.BIC
            txtIBAN.Text = mregCli.IBAN
            txtObservCliente.Text = mregCli.ObservInt

            Try
                ds.Tables.Clear()
                da.Dispose()

            Catch ex As Exception

            End Try


            ' These are inner joins, so a detail line only appears if its product, that product's
            ' family and its Iva_Id all exist in their tables.
            st = "SELECT Detalles.LineaFra,Detalles.Doc,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,Detalles.Concepto,"
            st &= "Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe,Detalles.Iva_Id,Iva.Iva,Detalles.Fra_Id,Detalles.Alb_Id,Detalles.LineaAlb"
            st &= " FROM Iva INNER JOIN"
            st &= " (Detalles INNER JOIN"
            st &= " (Productos INNER JOIN Familias"
            st &= " ON Productos.Fam_Id = Familias.Fam_Id)"
            st &= " ON Detalles.Prod_Id = Productos.Prod_Id)"
            st &= " ON Iva.Iva_Id = Detalles.Iva_Id"
            st &= " WHERE Detalles.Fra_Id=" & mregFra.Fra_Id
            st &= " ORDER BY Detalles.LineaFra;"

            da = New OleDbDataAdapter(st, ConexionConBD)

            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source)
            da.Fill(ds, "coDetalles")

            dgvDetalles.RowCount = 0
            dgvDetalles.RowCount = ds.Tables("coDetalles").Rows.Count

            Dim indice As Integer = -1


            For Each reg In ds.Tables("coDetalles").Rows


                indice = ValCDbl(reg("LineaFra")) - 1
                If indice > dgvDetalles.RowCount - 1 Then
                    dgvDetalles.RowCount = indice + 1
                End If
                If indice >= 0 Then
                    dgvDetalles("LineaFra", indice).Value = reg("LineaFra")
                    dgvDetalles("Doc", indice).Value = reg("Doc")
                    dgvDetalles("Fam_Id", indice).Value = reg("Fam_Id")
                    dgvDetalles("Fam", indice).Value = reg("Nombre")
                    dgvDetalles("Prod_Id", indice).Value = reg("Prod_Id")
                    dgvDetalles("Codigo", indice).Value = reg("Codigo")
                    dgvDetalles("Concepto", indice).Value = reg("Concepto")
                    dgvDetalles("LineaAlb", indice).Value = reg("LineaAlb")
                    dgvDetalles("Fra_Id", indice).Value = reg("Fra_Id")
                    dgvDetalles("Alb_Id", indice).Value = reg("Alb_Id")


                    ' Lines whose family name is "TEXT" keep only their descriptive columns.
                    ' Quantities, price, amount and Iva stay empty, so Recalcular adds nothing for
                    ' them.
                    If reg("Nombre") <> "TEXT" Then
                        dgvDetalles("Unidades", indice).Value = reg("Unidades")
                        dgvDetalles("Precio", indice).Value = reg("Precio")
                        dgvDetalles("Dto", indice).Value = reg("Dto")
                        dgvDetalles("Importe", indice).Value = reg("Importe")
                        dgvDetalles("Iva_Id", indice).Value = reg("Iva_Id")
                        dgvDetalles("Iva", indice).Value = reg("Iva")
                    End If
                End If
            Next


            Try
                ds.Tables.Clear()
                da.Dispose()
            Catch ex As Exception

            End Try

            ' Rows are renumbered by grid position, which closes any numbering gaps left by the
            ' stored LineaFra values. Every row without a Doc gets "T", the same value
            ' NuevaFactura gives new lines.
            For Each cdr As DataGridViewRow In dgvDetalles.Rows
                cdr.Cells("LineaFra").Value = cdr.Index + 1
                If ValString(cdr.Cells("Doc").Value) = "" Then
                    cdr.Cells("Doc").Value = "T"
                End If
            Next
            ' chkVtos is cleared so that Recalcular only refreshes the totals and the Iva grid.
            ' The due dates shown come from the Recibos table below.
            chkVtos.Checked = False
            Recalcular()

            'Abrimos Vencimientos
            st = "SELECT Vto,NPlazo,TPlazo,Importe FROM Recibos WHERE Fra_Id = " & mregFra.Fra_Id
            st &= " ORDER BY Vto;"

            da = New OleDbDataAdapter(st, ConexionConBD)

            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source)
            da.Fill(ds, "Recibos")

            dgvVtos.RowCount = 0
            dgvVtos.RowCount = ds.Tables("Recibos").Rows.Count

            i = 0

            For Each reg In ds.Tables("Recibos").Rows
                dgvVtos("FechaVto", i).Value = reg.Item("Vto")
                dgvVtos("NPlazo", i).Value = reg.Item("NPlazo")
                dgvVtos("TPlazo", i).Value = reg.Item("TPlazo")
                dgvVtos("ImpVto", i).Value = reg.Item("Importe")
                i += 1
            Next

            dgvVtos.ClearSelection()

            Try
                ds.Tables.Clear()
                da.Dispose()
            Catch ex As Exception

            End Try

            ' Albaranes are linked by the invoice number held in FraNum, not by Fra_Id.
            st = "SELECT * FROM Albaranes WHERE FraNum = " & mregFra.numero

            da = New OleDbDataAdapter(st, ConexionConBD)

            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source, "Albaranes")
            da.Fill(ds, "Albaranes")

            dgvAlbaranes.RowCount = 0
            dgvAlbaranes.RowCount = ds.Tables("Albaranes").Rows.Count

            i = 0

            For Each reg In ds.Tables("Albaranes").Rows
                dgvAlbaranes("Numero", i).Value = reg.Item("Numero")
                dgvAlbaranes("Fecha", i).Value = reg.Item("Fecha")
                dgvAlbaranes("Base", i).Value = reg.Item("Base")
                dgvAlbaranes("Importe", i).Value = reg.Item("Importe")
                i += 1
            Next


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The connection is closed whether loading finished, stopped early or failed.
        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If


        Try
            ds.Tables.Clear()
            ds.Dispose()
            da.Dispose()
        Catch ex As Exception

        End Try

        ' Both change flags are cleared last, so filling the controls during the load is not taken
        ' as a user edit.
        mFichaChange = False
        mNumFraChange = False

    End Sub

    Private Sub NuevaFactura()
        Dim cmd As OleDbCommand
        Dim fecha As Date
        Dim numero As Long
        Dim st As String

        Try
            ' The next number is the highest stored Numero plus 1, and the proposed date is the
            ' latest stored Fecha. On an empty table Max returns NULL, CLng raises, and the Catch
            ' falls back to number 1 and today's date. Any failure in either query has the same
            ' result.
            st = "SELECT Max(Numero) AS MaxNumero FROM Facturas"
            cmd = New OleDbCommand(st, ConexionConBD)
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If

            numero = CLng(cmd.ExecuteScalar)
            cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Facturas"
            fecha = CDate(cmd.ExecuteScalar)
            numero += 1
        Catch ex As Exception
            numero = 1
            fecha = Now.Date
        End Try
        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If

        txtNumFra.Text = Format(numero, "00000")
        txtFechaFra.Text = fecha

        txtObservCliente.Text = ""
        txtObservFacturaInt.Text = ""
        txtObservFacturaImp.Text = ""

        txtCliCodigo.Text = ""
        txtCliNombre.Text = ""
        txtCliDireccion.Text = ""
        txtCliNIF.Text = ""
        txtBanco.Text = ""
        txtBIC.Text = ""
        txtIBAN.Text = ""


        mregFra.Fra_Id = 0
        mregFra.numero = 0
        ' A new invoice starts with RIva_Id 1, so Recalcular adds no Rec until it is set to 2.
        mregFra.RIva_Id = 1
        mregFra.Cl_Id = 0

        mregCli.Cl_Id = 0

        mregFP.FP_Id = regFPdef.FP_Id
        mregFP.Nombre = regFPdef.Nombre
        mregFP.Plazos = regFPdef.Plazos
        mregFP.PDias = regFPdef.PDias
        mregFP.MDias = regFPdef.MDias
        mregFP.DM = regFPdef.DM
        mregFra.FP_Id = regFPdef.FP_Id


        dgvDetalles.Rows.Clear()
        ' Ten blank lines are prepared, numbered 1 to 10 and set to Doc "T", matching what
        ' AbrirFactura gives stored lines.
        dgvDetalles.RowCount = 10
        For Each cdr As DataGridViewRow In dgvDetalles.Rows
            cdr.Cells("LineaFra").Value = cdr.Index + 1
            cdr.Cells("Doc").Value = "T"

        Next

        dgvIvas.Rows.Clear()
        dgvVtos.Rows.Clear()
        dgvAlbaranes.Rows.Clear()

        mFichaChange = False
        mNumFraChange = False

        lblBaseImponible.Text = "0"
        lblIva.Text = "0"
        lblTotalFra.Text = "0"
        TabControl1.SelectedIndex = 0

        ' The whole proposed number is selected so that typing replaces it.
        txtNumFra.SelectionLength = txtNumFra.TextLength


    End Sub
End Class
