' Shows Detalles rows joined with Facturas, Productos and Familias in a read-only grid, and totals
' their Importe, limited by the filters the user ticks. Load builds the adapter and the DataSet
' with a first query that sets up the grid's columns. btnMostrar then builds one shared FROM/WHERE
' text and runs it twice: once as a SUM through ExecuteScalar and once as the row query through
' the same adapter, so the total and the grid cover the same rows. Filter values come from the
' shared frmFraListados picker, and the date boxes keep FechaInicio and FechaFinal up to date for
' the date filter.
Option Explicit On
Imports System.Data.OleDb
Public Class frmFraInformes

    ''' <summary>
    ''' Holds the single "Informes" table bound to dgvInformes. btnMostrar clears and refills this
    ''' same table, so the grid binding made in Load stays valid.
    ''' </summary>
    Dim dsBase As DataSet

    Private daInformes As OleDbDataAdapter
    Private daConceptos As OleDbDataAdapter
    Dim cmdUpdate As OleDbCommand
    Dim cmdInsert As OleDbCommand
    Dim cmdDelete As OleDbCommand

    Private mAntReg As Long
    Private mFichaChange As Boolean
    Private mFichaNew As Boolean

    Private mregRec As datRec
    ''' <summary>
    ''' mregCli, mregFam and mregProd keep the last record picked in the listing dialog. btnMostrar
    ''' reads their Cl_Id, Fam_Id and Prod_Id when the matching check box is ticked.
    ''' </summary>
    Private mregCli As datCli
    Private mregER As datER
    Private mregERIns As datER
    Private mregFra As datFra
    Private mregInsCli As datCli
    Private mregProd As datProd
    Private mregFam As datFam

    ''' <summary>
    ''' These are the date bounds placed between # marks in the Facturas.Fecha filter. Load sets
    ''' them to the first and last day of the current year as day-first text. The date boxes replace
    ''' them with ValCDate's "i" result on Enter or on losing focus.
    ''' </summary>
    Private FechaInicio As String
    Private FechaFinal As String
    Private strQry As String

    Private Sub frmFraInformes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Me.Dispose()

    End Sub
    Private Sub frmFraInformes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Opens as a maximized child of the MDIFra window.
        Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized

        ' Uses the same column list and joins as btnMostrar, but only rows whose Det_Id is 0 are
        ' loaded here. This load fixes the table's columns, which the grid settings below address
        ' by name.
        strQry = "SELECT Facturas.Numero,Facturas.Fecha,Familias.Fam_Id,Familias.Nombre,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe"
        strQry = strQry & " FROM Familias INNER JOIN"
        strQry = strQry & " (Facturas INNER JOIN"
        strQry = strQry & " (Detalles INNER JOIN Productos"
        strQry = strQry & " ON Detalles.Prod_Id = Productos.Prod_Id)"
        strQry = strQry & " ON Facturas.Fra_Id = Detalles.Fra_Id)"
        strQry = strQry & " ON Familias.Fam_Id = Detalles.Fam_Id"
        strQry = strQry & " WHERE Detalles.Det_Id = 0"
        strQry = strQry & " ORDER BY Facturas.Numero,Detalles.LineaFra"

        daInformes = New OleDbDataAdapter(strQry, ConexionConBD)

        'Creamos el dataset
        dsBase = New DataSet

        With daInformes
            ' AddWithKey plus FillSchema copies the source's key and column constraints into the
            ' table before rows are added. Later fills then match rows by that key.
            .MissingSchemaAction = MissingSchemaAction.AddWithKey
            .FillSchema(dsBase, SchemaType.Source)
            .Fill(dsBase, "Informes")
        End With

        With dgvInformes
            .DataSource = dsBase
            .DataMember = dsBase.Tables("Informes").TableName
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
        End With

        'Ocultamos las columnas que no queremos ver en el DataGridView
        Dim DGVColumn As DataGridViewColumn
        ' Every column is hidden first and only the listed ones are shown again, so any other
        ' column from the query, such as Fam_Id, stays out of view.
        For Each DGVColumn In dgvInformes.Columns
            DGVColumn.Visible = False
        Next DGVColumn

        dgvInformes.Columns("Numero").Visible = True
        dgvInformes.Columns("Numero").Width = 50
        dgvInformes.Columns("Numero").HeaderText = "Fra"
        dgvInformes.Columns("Fecha").Visible = True
        dgvInformes.Columns("Fecha").Width = 75
        dgvInformes.Columns("Nombre").Visible = True 'Familia
        dgvInformes.Columns("Nombre").HeaderText = "Familia"
        dgvInformes.Columns("Codigo").Visible = True 'Producto
        dgvInformes.Columns("Concepto").Visible = True
        dgvInformes.Columns("Concepto").Width = 250
        dgvInformes.Columns("Unidades").Visible = True
        dgvInformes.Columns("Precio").Visible = True
        dgvInformes.Columns("Dto").Visible = True
        dgvInformes.Columns("Dto").Width = 50
        dgvInformes.Columns("Importe").Visible = True

        ' Numeric columns are right-aligned with thousands separators and two decimals, so 1234.5
        ' shows as 1,234.50, with the separators following the current culture.
        dgvInformes.Columns("Unidades").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Unidades").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Precio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Precio").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Dto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Dto").DefaultCellStyle.Format = "#,##0.00"
        dgvInformes.Columns("Importe").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvInformes.Columns("Importe").DefaultCellStyle.Format = "#,##0.00"


        ''Si tenemos registros seleccionamos primer elemento
        If dgvInformes.RowCount > 0 Then
            ' Runs only when the grid has rows, since scrolling to or selecting row 0 of an empty
            ' grid would raise an error.
            dgvInformes.FirstDisplayedScrollingRowIndex = 0
            dgvInformes.CurrentCell = dgvInformes.Item("Numero", 0)
        End If


        ToolTipbtnListClientes.SetToolTip(btnListClientes, "Listado de Clientes")
        ToolTipbtnListFamilias.SetToolTip(btnListFamilias, "Listado de Familias")
        ToolTipbtnListProductos.SetToolTip(btnListProductos, "Listado de Productos")

        ' Built day first: "01/01/" plus the current year for the start, and "31/12/" plus the
        ' current year for the end.
        FechaInicio = "01/01/" & (Now.Year).ToString
        FechaFinal = "31/12/" & (Now.Year).ToString

        txtFechaIni.Text = FechaInicio
        txtFechaFin.Text = FechaFinal

        ' Default number range for the number filter. The user can edit both ends.
        txtNumFraIni.Text = "1"
        txtNumFraFin.Text = "9999"

    End Sub

    Private Sub btnListClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListClientes.Click

        With frmFraListados
            .Listado = "Clientes"
            .ShowDialog()
        End With
        ' SelectItem and regCli are globals set by frmFraListados. Clearing the flag at once means
        ' the next check starts from False unless the dialog sets it again.
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If


    End Sub

    Private Sub btnListFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListFamilias.Click

        With frmFraListados
            .Listado = "Familias"
            .ShowDialog()
        End With
        ' Same pick pattern as the client button, storing the family record used by the Fam_Id
        ' filter.
        If SelectItem Then
            SelectItem = False
            mregFam = regFam
            txtFamilias.Text = mregFam.Nombre
        End If

    End Sub

    Private Sub btnListProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListProductos.Click

        With frmFraListados
            .Listado = "Productos"
            .ShowDialog()
        End With
        ' Same pick pattern, storing the product record used by the Detalles.Prod_Id filter.
        If SelectItem Then
            SelectItem = False
            mregProd = regProd
            txtProductos.Text = mregProd.Nombre
        End If

    End Sub

    Private Sub btnMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrar.Click

        ' FiltroOK records whether a condition is already in WhereString, so " AND" goes only
        ' between conditions. For example, with chkFamilias (Fam_Id 3) and chkNumFacturas (1 to
        ' 9999) ticked, the text ends in " WHERE (Familias.Fam_Id = 3) AND (Facturas.Numero
        ' BETWEEN 1 AND 9999)".
        Dim FiltroOK As Boolean = False
        Dim WhereString As String
        Dim mTotalImporte As Double
        Dim cmdImporteNeto As OleDbCommand

        Try
            WhereString = " FROM Familias INNER JOIN"
            WhereString = WhereString & " (Facturas INNER JOIN"
            WhereString = WhereString & " (Detalles INNER JOIN Productos"
            WhereString = WhereString & " ON Detalles.Prod_Id = Productos.Prod_Id)"
            WhereString = WhereString & " ON Facturas.Fra_Id = Detalles.Fra_Id)"
            WhereString = WhereString & " ON Familias.Fam_Id = Detalles.Fam_Id"

            ' WHERE is added only when at least one box is ticked. With none ticked, both queries
            ' cover every joined Detalles row.
            If chkCliente.Checked Or chkFamilias.Checked Or chkFamNotText.Checked Or chkProductos.Checked Or chkNumFacturas.Checked Or chkFechasFacturas.Checked Then
                WhereString = WhereString & " WHERE"
                If chkCliente.Checked Then
                    WhereString = WhereString & " (Facturas.Cl_Id = " & mregCli.Cl_Id & ")"
                    FiltroOK = True
                End If
                If chkFamilias.Checked Then
                    If FiltroOK Then
                        WhereString = WhereString & " AND"
                    End If
                    WhereString = WhereString & " (Familias.Fam_Id = " & mregFam.Fam_Id & ")"
                    FiltroOK = True
                End If
                If chkFamNotText.Checked Then
                    If FiltroOK Then
                        WhereString = WhereString & " AND"
                    End If
                    ' Excludes lines whose family Nombre is exactly TEXT.
                    WhereString = WhereString & " (Familias.Nombre <> " & "'TEXT'" & ")"
                    FiltroOK = True
                End If
                If chkProductos.Checked Then
                    If FiltroOK Then
                        WhereString = WhereString & " AND"
                    End If
                    WhereString = WhereString & " (Detalles.Prod_Id = " & mregProd.Prod_Id & ")"
                    FiltroOK = True
                End If
                If chkNumFacturas.Checked Then
                    If FiltroOK Then
                        WhereString = WhereString & " AND"
                    End If
                    ' Val reads leading digits and gives 0 for an empty box. So a start of "12"
                    ' with an empty end produces BETWEEN 12 AND 0.
                    WhereString = WhereString & " (Facturas.Numero BETWEEN " & CLng(Val(txtNumFraIni.Text)) & " AND " & CLng(Val(txtNumFraFin.Text)) & ")"
                    FiltroOK = True
                End If
                If chkFechasFacturas.Checked Then
                    If FiltroOK Then
                        WhereString = WhereString & " AND"
                    End If
                    ' Uses the FechaInicio and FechaFinal fields, not the box text, wrapped in #
                    ' date delimiters.
                    WhereString = WhereString & " (Facturas.Fecha BETWEEN " & "#" & FechaInicio & "# AND #" & FechaFinal & "#)"
                    FiltroOK = True
                End If
            End If

            ' The total runs over the same FROM/WHERE text as the grid query below, so lblImporte
            ' sums the Importe values the grid will list.
            strQry = "SELECT sum(Detalles.Importe) as Total" & WhereString
            cmdImporteNeto = New OleDbCommand(strQry, ConexionConBD)
            ' The connection is opened only when closed. It is closed again after the Try block,
            ' whether the queries succeed or the Catch shows an error.
            If ConexionConBD.State = ConnectionState.Closed Then
                ConexionConBD.Open()
            End If

            mTotalImporte = ValCDbl(cmdImporteNeto.ExecuteScalar)
            cmdImporteNeto.Dispose()

            lblImporte.Text = Format(mTotalImporte, "#,##0.00")

            ' Rows are cleared before the new Fill. Otherwise Fill would add to, or merge by key
            ' with, the rows of the previous search in the same table.
            dsBase.Tables("Informes").Rows.Clear()

            strQry = "SELECT Facturas.Numero,Facturas.Fecha,Familias.Fam_Id,Familias.Nombre,Productos.Codigo,Detalles.Concepto,Detalles.Unidades,Detalles.Precio,Detalles.Dto,Detalles.Importe"
            strQry = strQry & WhereString & " ORDER BY Facturas.Numero,Detalles.LineaFra"
            ' Only the command text changes; the adapter and connection set up in Load are reused.
            daInformes.SelectCommand.CommandText = strQry

            With daInformes
                .MissingSchemaAction = MissingSchemaAction.AddWithKey
                .FillSchema(dsBase, SchemaType.Source)
                .Fill(dsBase, "Informes")
            End With

        Catch ex As Exception
            ' Any failure, at open, total or fill, is shown as a message box. A failure after
            ' Rows.Clear leaves the grid empty.
            MsgBox(ex.Message)
        End Try

        If ConexionConBD.State = ConnectionState.Open Then
            ConexionConBD.Close()
        End If

    End Sub

    Private Sub txtNumFraIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraIni.KeyDown

        ' F3 opens the Facturas list and puts the picked record's numero at the start of the
        ' range. Handled stops further processing of the key.
        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Facturas"
                .ShowDialog()
            End With
            If SelectItem Then
                mregFra = regFra
                txtNumFraIni.Text = mregFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Only digits and Backspace are accepted from the keyboard. Other characters are swallowed.
    ''' </summary>
    Private Sub txtNumFraIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraIni.KeyPress

        Dim Numeros As String
        Numeros = "1234567890" & vbBack
        If Numeros.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    Private Sub txtNumFraFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumFraFin.KeyDown

        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Facturas"
                .ShowDialog()
            End With
            If SelectItem Then
                mregFra = regFra
                txtNumFraFin.Text = mregFra.numero
                SelectItem = False
            End If
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same keystroke rule as the start box: only digits and Backspace. Text placed by the F3 pick
    ''' is not filtered.
    ''' </summary>
    Private Sub txtNumFraFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFraFin.KeyPress

        Dim Numeros As String
        Numeros = "1234567890" & vbBack
        If Numeros.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub

    Private Sub txtFechaIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaIni.KeyDown

        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Facturas"
                .ShowDialog()
            End With
            If SelectItem Then
                mregFra = regFra
                ' Only the box text changes here. FechaInicio is refreshed on Enter or when the
                ' box loses focus, which happens before btnMostrar runs when the button is
                ' clicked.
                txtFechaIni.Text = mregFra.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub txtFechaIni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaIni.KeyPress

        Dim Numeros As String

        ' Backspace passes through. Enter normalises the text with ValCDate's "e" form, stores the
        ' "i" form in FechaInicio and is then swallowed. Other characters are kept only if they
        ' are digits or '/'.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            'no more test
        ElseIf e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaIni.SelectionLength = 0
            txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
            FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)
            e.Handled = True
        Else
            Numeros = "1234567890/"
            If Numeros.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaIni.LostFocus

        ' Does the same normalising as Enter, so FechaInicio follows the box every time focus
        ' leaves it.
        txtFechaIni.SelectionLength = 0
        txtFechaIni.Text = ValCDate(txtFechaIni.Text, "e", Now.Date)
        FechaInicio = ValCDate(txtFechaIni.Text, "i", Now.Date)

    End Sub

    Private Sub txtFechaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaFin.KeyDown

        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Facturas"
                .ShowDialog()
            End With
            If SelectItem Then
                mregFra = regFra
                ' The picked fecha goes only into the box; FechaFinal follows on Enter or
                ' LostFocus.
                txtFechaFin.Text = mregFra.fecha
                SelectItem = False
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub txtFechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaFin.KeyPress

        Dim Numeros As String

        ' Mirrors the start-date key rule, storing the "i" form in FechaFinal.
        If e.KeyChar = Convert.ToChar(Keys.Back) Then
            'no more test
        ElseIf e.KeyChar = Convert.ToChar(Keys.Return) Then
            txtFechaFin.SelectionLength = 0
            txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
            FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)
            e.Handled = True
        Else
            Numeros = "1234567890/"
            If Numeros.IndexOf(e.KeyChar) = -1 Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub txtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaFin.LostFocus

        ' Same as the start-date LostFocus, keeping FechaFinal in step with the box.
        txtFechaFin.SelectionLength = 0
        txtFechaFin.Text = ValCDate(txtFechaFin.Text, "e", Now.Date)
        FechaFinal = ValCDate(txtFechaFin.Text, "i", Now.Date)

    End Sub


    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown

        ' F3 opens the client list; a pick replaces mregCli and the shown Nombre.
        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Clientes"
                .ShowDialog()
            End With
            If SelectItem Then
                SelectItem = False
                mregCli = regCli
                txtCliente.Text = mregCli.Nombre
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress

        ' Any character typed opens the client list instead of being entered, so the box only
        ' shows a picked client's Nombre. F3 raises no KeyPress, so only KeyDown handles it and
        ' the list does not open twice.
        With frmFraListados
            .Listado = "Clientes"
            .ShowDialog()
        End With
        If SelectItem Then
            SelectItem = False
            mregCli = regCli
            txtCliente.Text = mregCli.Nombre
        End If
        e.Handled = True

    End Sub

    Private Sub txtFamilias_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFamilias.KeyDown

        ' F3 opens the family list; a pick replaces mregFam and the shown Nombre.
        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Familias"
                .ShowDialog()
            End With
            If SelectItem Then
                SelectItem = False
                mregFam = regFam
                txtFamilias.Text = mregFam.Nombre
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub txtFamilias_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFamilias.KeyPress

        ' Any typed character opens the family list and is then swallowed, as in the client box.
        With frmFraListados
            .Listado = "Familias"
            .ShowDialog()
        End With
        If SelectItem Then
            SelectItem = False
            mregFam = regFam
            txtFamilias.Text = mregFam.Nombre
        End If
        e.Handled = True

    End Sub

    Private Sub txtProductos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProductos.KeyDown

        ' F3 opens the product list; a pick replaces mregProd and the shown Nombre.
        If e.KeyCode = Keys.F3 Then
            With frmFraListados
                .Listado = "Productos"
                .ShowDialog()
            End With
            If SelectItem Then
                SelectItem = False
                mregProd = regProd
                txtProductos.Text = mregProd.Nombre
            End If
            e.Handled = True
        End If

    End Sub

    Private Sub txtProductos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProductos.KeyPress

        ' Any typed character opens the product list and is then swallowed, as in the client box.
        With frmFraListados
            .Listado = "Productos"
            .ShowDialog()
        End With
        If SelectItem Then
            SelectItem = False
            mregProd = regProd
            txtProductos.Text = mregProd.Nombre
        End If
        e.Handled = True

    End Sub

    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        ' Closing raises FormClosing, which disposes the form.
        Me.Close()
    End Sub
End Class
