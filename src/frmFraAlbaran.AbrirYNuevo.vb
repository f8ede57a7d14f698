' Fills the delivery-note form either from a stored note or with a blank or pre-filled new one.
' AbrirAlbaran reads the note, its payment terms, its client and its detail lines through the
' shared ConexionConBD into one DataSet, then copies them into the mregAlb, mregFP and mregCli
' records and the form controls. NuevoAlbaran clears everything for a new note, and
' NuevoAlbaranDat does the same but keeps the current client and lines. Each routine opens the
' connection only if it is closed and closes it again before returning. Each one also resets the
' mFichaChange and mNumFraChange flags.
Imports System.Data.OleDb
Partial Public Class frmFraAlbaran
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the note whose Numero equals numAlbaran. If there is no such note, numAlbaran is set
    ''' to 0 for the caller and the form is left as it was. All four queries fill named tables of
    ''' the same DataSet, and each new adapter is created only after the previous one is disposed.
    ''' </summary>
    Private Sub AbrirAlbaran(ByRef numAlbaran As Long)
        Dim ds As New DataSet
        Dim da As OleDbDataAdapter
        Dim sql As String
        Dim fila As DataRow
        Try
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If
            sql = "SELECT * FROM Albaranes WHERE Numero = " & numAlbaran
            da = New OleDbDataAdapter(sql, ConexionConBD)
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source, "Albaranes")
            da.Fill(ds, "Albaranes")
            ' The jump to salida skips the remaining loads but still closes the connection and
            ' clears the change flags.
            If (ds.Tables("Albaranes").Rows.Count = 0) Then
                numAlbaran = 0
                GoTo salida
            End If
            fila = ds.Tables("Albaranes").Rows(0)
            mregAlb.Alb_Id = fila.Item("Alb_Id")
            mregAlb.numero = fila.Item("Numero")
            mregAlb.fecha = fila.Item("Fecha")
            mregAlb.Cl_Id = fila.Item("Cl_Id")
            mregAlb.ObservAlb = ValString(fila.Item("ObservAlb"), 0, "")
            mregAlb.ObservAlbImpr = ValString(fila.Item("ObservAlbImpr"), 0, "")
            mregAlb.ObservFra = ValString(fila.Item("ObservFra"), 0, "")
            mregAlb.FP_Id = fila.Item("FP_Id")
            mregAlb.RIva_Id = fila.Item("RIva_Id")
            mregAlb.FraNum = fila.Item("FraNum")
            fila = Nothing

            ' The stored number is shown padded to four digits, so 7 displays as "0007".
            txtNumFra.Text = Format(mregAlb.numero, "0000")
            txtFechaFra.Text = mregAlb.fecha
            txtObservAlbaranInt.Text = mregAlb.ObservAlb
            txtObservAlbaranImp.Text = mregAlb.ObservAlbImpr
            txtObservFacturaImp.Text = mregAlb.ObservFra
            If mregAlb.FraNum > 0 Then
                lblNumFactura.Text = mregAlb.FraNum
            Else
                lblNumFactura.Text = "No Facturado"
            End If
            da.Dispose()
            da = Nothing

            sql = "SELECT * FROM FP WHERE FP_Id = " & (mregAlb.FP_Id)
            da = New OleDbDataAdapter(sql, ConexionConBD)
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source, "FP")
            da.Fill(ds, "FP")

            ' Rows(0) throws if the payment term or client row is missing; the Catch then only
            ' shows the message, and the form stays partly filled.
            fila = ds.Tables("FP").Rows(0)
            mregFP.FP_Id = (fila.Item("FP_Id"))
            mregFP.Nombre = fila.Item("Nombre")
            mregFP.Plazos = fila.Item("Plazos")
            mregFP.PDias = fila.Item("PDias")
            mregFP.MDias = fila.Item("MDias")
            mregFP.DM = fila.Item("DM")
            fila = Nothing

            txtFP.Text = mregFP.Nombre
            da.Dispose()
            da = Nothing

            sql = "SELECT * FROM Clientes WHERE Cl_Id = " & (mregAlb.Cl_Id)
            da = New OleDbDataAdapter(sql, ConexionConBD)
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.FillSchema(ds, SchemaType.Source, "Clientes")
            da.Fill(ds, "Clientes")

            fila = ds.Tables("Clientes").Rows(0)
            mregCli.Cl_Id = (fila.Item("Cl_Id"))
            mregCli.Codigo = (fila.Item("Codigo"))
            mregCli.Nombre = (fila.Item("Nombre"))
            mregCli.Direccion = (fila.Item("Direccion"))
            mregCli.Poblacion = (fila.Item("Poblacion"))
            mregCli.CodPostal = (fila.Item("CodPostal"))
            mregCli.Provincia = (fila.Item("Provincia"))
            mregCli.NIF = (fila.Item("NIF"))
            mregCli.Banco = (fila.Item("Banco"))
            ' Only these optional client columns go through ValString with an empty-string
            ' default. The other client columns are assigned directly.
            mregCli.BIC = ValString(fila.Item("BIC"), 0, "")
            mregCli.IBAN = ValString(fila.Item("IBAN"), 0, "")
            mregCli.ObservInt = ValString(fila.Item("ObservInt"), 0, "")
            fila = Nothing

            txtCliCodigo.Text = mregCli.Codigo
            txtCliNombre.Text = mregCli.Nombre
            txtCliDireccion.Text = mregCli.Direccion
            txtCliNIF.Text = mregCli.NIF
            txtBanco.Text = mregCli.Banco
            txtBIC.Text = mregCli.BIC
            txtIBAN.Text = mregCli.IBAN
            txtObservCliente.Text = mregCli.ObservInt


            ' Joins each detail line to its product, the product's family and its VAT rate, in
            ' line order. A line whose product, family or VAT id has no match is dropped by the
            ' inner joins.
            sql = "SELECT Detalles.LineaAlb,Detalles.Doc,Familias.Fam_Id,Familias.Nombre,Productos.Prod_Id,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe,Detalles.Iva_Id,Iva.Iva,Detalles.Alb_Id"
            sql = sql & " FROM Iva INNER JOIN"
            sql = sql & " (Detalles INNER JOIN"
            sql = sql & " (Productos INNER JOIN Familias"
            sql = sql & " ON Productos.Fam_Id = Familias.Fam_Id)"
            sql = sql & " ON Detalles.Prod_Id = Productos.Prod_Id)"
            sql = sql & " ON Iva.Iva_Id = Detalles.Iva_Id"
            sql = sql & " WHERE Detalles.Alb_Id=" & mregAlb.Alb_Id
            sql = sql & " ORDER BY Detalles.LineaAlb;"

            da.Dispose()
            da = Nothing

            Dim fila2 As DataRow
            Dim fila3 As DataGridViewRow

            da = New OleDbDataAdapter(sql, ConexionConBD)
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' No table name is given here, so FillSchema writes the schema to the DataSet's
            ' default table name rather than to coDetalles.
            da.FillSchema(ds, SchemaType.Source)
            da.Fill(ds, "coDetalles")
            dgvDetalles.RowCount = 0
            ' The grid starts with one row per fetched line, but each line is placed by its
            ' LineaAlb value rather than by its order.
            dgvDetalles.RowCount = ds.Tables("coDetalles").Rows.Count
            Dim i As Integer = -1
            For Each fila2 In ds.Tables("coDetalles").Rows
                i = ValCDbl(fila2.Item("LineaAlb")) - 1
                If i > dgvDetalles.RowCount - 1 Then
                    dgvDetalles.RowCount = i + 1
                End If

                If i >= 0 Then
                    dgvDetalles.Item("LineaAlb", i).Value = fila2.Item("LineaAlb")
                    dgvDetalles.Item("Doc", i).Value = fila2.Item("Doc")
                    dgvDetalles.Item("Fam_Id", i).Value = fila2.Item("Fam_Id")
                    dgvDetalles.Item("Fam", i).Value = fila2.Item("Nombre")
                    dgvDetalles.Item("Prod_Id", i).Value = fila2.Item("Prod_Id")
                    dgvDetalles.Item("Codigo", i).Value = (fila2.Item("Codigo"))
                    dgvDetalles.Item("Concepto", i).Value = fila2.Item("Concepto")
                    ' Lines whose family is named "TEXT" are description-only, so their quantity,
                    ' price, discount, amount and VAT cells stay empty.
                    If fila2.Item("Nombre") <> "TEXT" Then
                        dgvDetalles.Item("Unidades", i).Value = fila2.Item("Unidades")
                        dgvDetalles.Item("Precio", i).Value = fila2.Item("Precio")
                        dgvDetalles.Item("Dto", i).Value = fila2.Item("Dto")
                        dgvDetalles.Item("Importe", i).Value = fila2.Item("Importe")
                        dgvDetalles.Item("Iva_Id", i).Value = fila2.Item("Iva_Id")
                        dgvDetalles.Item("Iva", i).Value = fila2.Item("Iva")
                    End If
                End If
            Next
            For Each fila3 In dgvDetalles.Rows
                fila3.Cells("LineaAlb").Value = fila3.Index + 1
                If ValString(fila3.Cells("Doc").Value, 0, "") = "" Then
                    fila3.Cells("Doc").Value = "T"
                End If
            Next
            ' Totals are computed only after the grid holds every line.
            Recalcular()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
salida:
        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If
        ' The adapter may never have been created if the first query failed, so disposal errors
        ' are swallowed here.
        Try
            ds.Tables.Clear()
            ds.Dispose()
            da.Dispose()
        Catch ex As Exception
        End Try
        ' The form has just been loaded, so it starts as unchanged.
        mFichaChange = False
        mNumFraChange = False
    End Sub
    ''' <summary>
    ''' Proposes the next note number and the latest stored date, then blanks every field and resets
    ''' the records. The payment terms come from the regFPdef default.
    ''' </summary>
    Private Sub NuevoAlbaran()
        'Prepara la ficha para un Nuevo Albaran
        Dim sql As String
        Dim cmd As OleDbCommand
        Dim fecha As Date
        Dim num As Long
        Try
            sql = "SELECT Max(Numero) AS MaxNumero FROM Albaranes"
            cmd = New OleDbCommand(sql, ConexionConBD)
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If
            ' On an empty table Max returns DBNull and converting it to Long or Date throws, so
            ' the Catch proposes number 1 with today's date.
            num = cmd.ExecuteScalar
            cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Albaranes"
            fecha = cmd.ExecuteScalar
            num = num + 1
        Catch ex As Exception
            num = 1
            fecha = Now.Date
        End Try
        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If
        ' The proposed number only goes into the text box; mregAlb.numero stays 0 below.
        txtNumFra.Text = Format(num, "00000")
        txtFechaFra.Text = fecha
        lblNumFactura.Text = "No Facturado"
        txtObservCliente.Text = ""
        txtObservAlbaranInt.Text = ""
        txtObservAlbaranImp.Text = ""
        txtObservFacturaImp.Text = ""
        txtCliCodigo.Text = ""
        txtCliNombre.Text = ""
        txtCliDireccion.Text = ""
        txtCliNIF.Text = ""
        txtBanco.Text = ""
        txtBIC.Text = ""
        txtIBAN.Text = ""

        ' Zeroing Cl_Id marks that no client is loaded, which NuevoAlbaranDat checks.
        mregAlb.Alb_Id = 0
        mregAlb.numero = 0
        ' A new note starts with VAT regime id 1.
        mregAlb.RIva_Id = 1
        mregAlb.FraNum = 0
        mregAlb.Cl_Id = 0

        mregCli.Cl_Id = 0

        ' Copies every field of the default payment term into both the working record and the
        ' note, so they agree from the start.
        mregFP.FP_Id = regFPdef.FP_Id
        mregFP.Nombre = regFPdef.Nombre
        mregFP.Plazos = regFPdef.Plazos
        mregFP.PDias = regFPdef.PDias
        mregFP.MDias = regFPdef.MDias
        mregFP.DM = regFPdef.DM
        mregAlb.FP_Id = regFPdef.FP_Id
        txtFP.Text = regFPdef.Nombre
        ' Ten empty lines numbered 1 to 10 with Doc "T" are ready for input.
        dgvDetalles.Rows.Clear()
        dgvDetalles.RowCount = 10
        For Each filaD As DataGridViewRow In dgvDetalles.Rows
            filaD.Cells("LineaAlb").Value = filaD.Index + 1
            filaD.Cells("Doc").Value = "T"
        Next
        dgvIvas.Rows.Clear()
        dgvVtos.Rows.Clear()
        mFichaChange = False
        mNumFraChange = False
        lblBaseImponible.Text = "0"
        lblIva.Text = "0"
        lblTotalFra.Text = "0"
        TabControl1.SelectedIndex = 0
        ' Selects the proposed number text so typing replaces it.
        txtNumFra.SelectionLength = txtNumFra.TextLength
    End Sub
    ''' <summary>
    ''' Starts a new note that reuses the data already on the form. Without a loaded client it
    ''' behaves exactly like NuevoAlbaran. With a client, only the number, date, invoice label and
    ''' note ids are reset, while client, payment terms, lines and observations stay.
    ''' </summary>
    Private Sub NuevoAlbaranDat()
        Dim sql As String
        Dim cmd As OleDbCommand
        Dim fecha As Date
        Dim num As Long

        If mregCli.Cl_Id = 0 Then
            NuevoAlbaran()
        Else
            Try
                ' Same next-number and latest-date logic as NuevoAlbaran, including the fallback
                ' to 1 and today's date.
                sql = "SELECT Max(Numero) AS MaxNumero FROM Albaranes"
                cmd = New OleDbCommand(sql, ConexionConBD)
                If ConexionConBD.State = ConnectionState.Closed Then
                    ConexionConBD.Open()
                End If
                num = cmd.ExecuteScalar
                cmd.CommandText = "SELECT Max(Fecha) AS MaxFecha FROM Albaranes"
                fecha = cmd.ExecuteScalar
                num = num + 1
            Catch ex As Exception
                num = 1
                fecha = Now.Date
            End Try
            If ConexionConBD.State = ConnectionState.Open Then
                ConexionConBD.Close()
            End If
            txtNumFra.Text = Format(num, "00000")
            txtFechaFra.Text = fecha
            lblNumFactura.Text = "No Facturado"
            ' Clearing Alb_Id and FraNum detaches the kept content from the note it came from, so
            ' the new note is uninvoiced.
            mregAlb.Alb_Id = 0
            mregAlb.numero = 0
            mregAlb.FraNum = 0
            ' Unlike NuevoAlbaran, this marks the form as changed, because the kept content has
            ' not been stored under the new number.
            mFichaChange = True
            mNumFraChange = False
            TabControl1.SelectedIndex = 0
            txtNumFra.SelectionLength = txtNumFra.TextLength

        End If

    End Sub
End Class
