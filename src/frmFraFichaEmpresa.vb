' Loads the Empresa table into an in-memory DataSet through an OleDb adapter and shows its first
' row in text boxes. Any key typed in those boxes sets mFichaChange. GuardarDatos copies the boxes
' into the shared regEmp record and then into that same first row, writes the row back with
' Update, refills the table and redisplays it. The toolbar and form closing both offer to save
' pending edits and go on only once a save has cleared the flag. MostrarDatos and GuardarDatos
' rely on dsBase having been filled in Load.
Imports System.Data.OleDb
Public Class frmFraFichaEmpresa

    Dim dsBase As DataSet       'Base de datos en memoria
    ''' <summary>
    ''' Built in Load. GuardarDatos reuses it for both Update and the refill that follows.
    ''' </summary>
    Dim daFicha As OleDbDataAdapter
    Dim mAntReg As Long         'Anterior valor registro modificado
    ''' <summary>
    ''' Set by every key event in the thirteen edit boxes. Cleared by a successful save, by
    ''' MostrarDatos, by BorrarDatos, or when the user declines to save from the toolbar.
    ''' </summary>
    Dim mFichaChange As Boolean 'Si se ha modificado la ficha
    Dim mFichaNew As Boolean    'Si es una ficha nueva

    Private Sub frmFraFichaEmpresa_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No closes the form without writing anything to the database.
        If mFichaChange Then
            ' If GuardarDatos rejects the data for a missing NIF or name, or cannot write it, the
            ' form stays open with the edits.
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = vbYes Then
                GuardarDatos()
                If mFichaChange Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
        Me.Dispose()
    End Sub

    Private Sub frmFraFichaEmpresa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSelect As String
        Dim cb As OleDbCommandBuilder


        'Inicializar objetos para la tabla 
        sSelect = "SELECT * FROM Empresa"
        ' The command builder below derives its UPDATE, INSERT and DELETE statements from this
        ' SELECT. Update and delete generation needs the Empresa table to return a key column, or
        ' the Get calls throw here in Load.
        daFicha = New OleDbDataAdapter(sSelect, ConexionConBD)
        cb = New OleDbCommandBuilder(daFicha)

        daFicha.UpdateCommand = cb.GetUpdateCommand()
        daFicha.InsertCommand = cb.GetInsertCommand()
        daFicha.DeleteCommand = cb.GetDeleteCommand()

        ' Creamos un conjunto de datos (Dataset).
        dsBase = New DataSet

        ' Y descargamos los datos.
        daFicha.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' AddWithKey plus FillSchema loads the primary key and column constraints. Because of that
        ' key, the Fill after each save merges rows by key instead of appending a second copy of
        ' the company row.
        daFicha.FillSchema(dsBase, SchemaType.Source, "Empresa")

        daFicha.Fill(dsBase, "Empresa")


        'Tratamiento de entradas de datos
        '-----------------------------------------------------------
        AddHandler txtNombre.GotFocus, AddressOf txtNIF_GotFocus
        ' Each of the twelve other boxes shares txtNIF's handlers, so every field selects its text
        ' on focus and marks the record as changed on any key.
        AddHandler txtDireccion.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtPoblacion.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtCodPostal.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtProvincia.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtTelefono.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtFax.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtWWW.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtEmail.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtBanco.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtBIC.GotFocus, AddressOf txtNIF_GotFocus
        AddHandler txtIBAN.GotFocus, AddressOf txtNIF_GotFocus

        AddHandler txtNombre.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtDireccion.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtPoblacion.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtCodPostal.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtProvincia.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtTelefono.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtFax.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtWWW.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtEmail.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtBanco.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtBIC.KeyDown, AddressOf txtNIF_KeyDown
        AddHandler txtIBAN.KeyDown, AddressOf txtNIF_KeyDown

        AddHandler txtNombre.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtDireccion.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtPoblacion.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtCodPostal.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtProvincia.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtTelefono.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtFax.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtWWW.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtEmail.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtBanco.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtBIC.KeyPress, AddressOf txtNIF_KeyPress
        AddHandler txtIBAN.KeyPress, AddressOf txtNIF_KeyPress

        ' These limits apply only to typing. Text assigned from the database in MostrarDatos is
        ' not cut to these lengths.
        txtNombre.MaxLength = 50
        txtDireccion.MaxLength = 50
        txtCodPostal.MaxLength = 5
        txtPoblacion.MaxLength = 30
        txtProvincia.MaxLength = 30

        txtNIF.MaxLength = 10
        txtTelefono.MaxLength = 12
        txtFax.MaxLength = 12
        txtWWW.MaxLength = 50
        txtEmail.MaxLength = 50
        txtBanco.MaxLength = 15
        txtBIC.MaxLength = 11
        txtIBAN.MaxLength = 34

        'Varibles estado
        mAntReg = -1
        mFichaChange = False
        mFichaNew = False
        SelectItem = False

        '----------------------------------------------------------
        'Poner ficha sólo lectura
        txtFicha.ReadOnly = True
        '----------------------------------------------------------
        TabControl1.SelectedIndex = 1
        ' The Empresa table was filled just above, so the first row can be shown now.
        MostrarDatos()

        Me.Show()

    End Sub

    ''' <summary>
    ''' Buttons are told apart by their caption text, so changing a button's Text breaks its case
    ''' here.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked


        ' Guardar skips the prompt because it saves directly below. Eliminar skips it and also has
        ' no case in the Select.
        If mFichaChange And e.ClickedItem.Text <> "Eliminar" And e.ClickedItem.Text <> "Guardar" Then
            If MsgBox("¿Desea Guardar los cambios?", MsgBoxStyle.YesNo) = vbYes Then
                GuardarDatos()
                ' A save that fails keeps the record and its edits on screen.
                If mFichaChange Then Exit Sub
            End If
            ' Otherwise the flags are cleared, so declining discards the pending edits.
            mFichaChange = False
            mFichaNew = False
        End If

        Select Case e.ClickedItem.Text
            Case "Nuevo"
                TabControl1.SelectedIndex = 1
                ' Only the boxes are cleared. Row 0 of dsBase stays in place, so the next Guardar
                ' overwrites the existing company row with the new values rather than adding a
                ' row.
                BorrarDatos()
            Case "Guardar"
                GuardarDatos()

            Case "Salir"
                SelectItem = False
                Me.Close()

        End Select
    End Sub

    ''' <summary>
    ''' Copies row 0 of Empresa into regEmp and then into the boxes and the read-only txtFicha
    ''' title. With an empty table nothing is shown, but the change flags are still cleared.
    ''' </summary>
    Private Sub MostrarDatos()
        Dim row As DataRow

        Try
            If dsBase.Tables("Empresa").Rows.Count = 0 Then
            Else
                row = dsBase.Tables("Empresa").Rows(0)
                regEmp.Emp_Id = row.Item("Emp_Id")
                regEmp.Nombre = row.Item("Nombre")
                regEmp.Direccion = row.Item("Direccion")
                regEmp.CodPostal = row.Item("CodPostal")
                regEmp.Poblacion = row.Item("Poblacion")
                regEmp.Provincia = row.Item("Provincia")
                regEmp.NIF = row.Item("NIF")
                regEmp.Telefono1 = row.Item("Telefono1")
                regEmp.Telefono2 = row.Item("Telefono2")
                regEmp.WWW = row.Item("WWW")
                regEmp.Email = row.Item("Email")
                regEmp.Banco = row.Item("Banco")
                ' Only BIC and IBAN go through ValString. The other columns are assigned from the
                ' row as they are.
                regEmp.BIC = ValString(row.Item("BIC"), 0, "")
                regEmp.IBAN = ValString(row.Item("IBAN"), 0, "")

                txtNombre.Text = regEmp.Nombre
                txtDireccion.Text = regEmp.Direccion
                txtCodPostal.Text = regEmp.CodPostal
                txtPoblacion.Text = regEmp.Poblacion
                txtProvincia.Text = regEmp.Provincia
                txtNIF.Text = regEmp.NIF
                txtTelefono.Text = regEmp.Telefono1
                txtFax.Text = regEmp.Telefono2
                txtWWW.Text = regEmp.WWW
                txtEmail.Text = regEmp.Email
                txtBanco.Text = regEmp.Banco
                txtBIC.Text = regEmp.BIC
                txtIBAN.Text = regEmp.IBAN

                txtFicha.Text = regEmp.Nombre
                row = Nothing
            End If
            mFichaChange = False
            mFichaNew = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validates NIF and name, then writes the boxes back into the single row that MostrarDatos
    ''' displayed.
    ''' </summary>
    Private Sub GuardarDatos()
            Dim row As DataRow

            ' With no key pressed since the last load, Guardar does nothing, even if the boxes
            ' differ from the database.
            If mFichaChange = False Then Exit Sub
            If txtNIF.Text.Trim = "" Then
                MsgBox("Debe introducir el NIF")
                Exit Sub
            End If
            If txtNombre.Text.Trim = "" Then
                MsgBox("Debe introducir un Nombre de Empresa")
                Exit Sub
            End If
            Try
                regEmp.Nombre = txtNombre.Text
                regEmp.Direccion = txtDireccion.Text
                regEmp.CodPostal = txtCodPostal.Text
                regEmp.Poblacion = txtPoblacion.Text
                regEmp.Provincia = txtProvincia.Text
                regEmp.NIF = txtNIF.Text
                regEmp.Telefono1 = txtTelefono.Text
                regEmp.Telefono2 = txtFax.Text
                regEmp.WWW = txtWWW.Text
                regEmp.Email = txtEmail.Text
                regEmp.Banco = txtBanco.Text
                regEmp.BIC = txtBIC.Text
                regEmp.IBAN = txtIBAN.Text

                ' Always row 0. On an empty table this throws and the catch below reports it, so
                ' this form edits the existing company row and never inserts one.
                row = dsBase.Tables("Empresa").Rows(0)
                row.Item("Nombre") = regEmp.Nombre
                row.Item("Direccion") = regEmp.Direccion
                row.Item("CodPostal") = regEmp.CodPostal
                row.Item("Poblacion") = regEmp.Poblacion
                row.Item("Provincia") = regEmp.Provincia
                row.Item("NIF") = regEmp.NIF
                row.Item("Telefono1") = regEmp.Telefono1
                row.Item("Telefono2") = regEmp.Telefono2
                row.Item("WWW") = regEmp.WWW
                row.Item("Email") = regEmp.Email
                row.Item("Banco") = regEmp.Banco
                row.Item("BIC") = regEmp.BIC
                row.Item("IBAN") = regEmp.IBAN
                row = Nothing

                ' Only row 0 has been touched, so Update sends it through the generated
                ' UpdateCommand.
                daFicha.Update(dsBase, "Empresa")

                ' Refetches the table so the row reflects what the database now holds. The primary
                ' key from FillSchema makes this overwrite the row rather than add to it.
                daFicha.Fill(dsBase, "Empresa")

                mFichaChange = False
                mFichaNew = False
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try

       
        ' Only a successful save gets here; a failed one keeps the edits and the change flags.
        MostrarDatos()

    End Sub

    ''' <summary>
    ''' Empties the edit boxes and clears mFichaChange. mFichaNew and the txtFicha title are left
    ''' untouched.
    ''' </summary>
    Private Sub BorrarDatos()
        txtNombre.Text = ""
        txtDireccion.Text = ""
        txtCodPostal.Text = ""
        txtPoblacion.Text = ""
        txtProvincia.Text = ""
        txtNIF.Text = ""
        txtTelefono.Text = ""
        txtFax.Text = ""
        txtWWW.Text = ""
        txtEmail.Text = ""
        txtBanco.Text = ""
        txtBIC.Text = ""
        txtIBAN.Text = ""

        mFichaChange = False
        SelectItem = False

    End Sub
    ''' <summary>
    ''' Selecting everything on focus lets the first typed character replace the whole field.
    ''' </summary>
    Private Sub txtNIF_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNIF.GotFocus
        Dim txt As TextBox
        txt = CType(sender, TextBox)

        txt.SelectAll()
    End Sub
    ''' <summary>
    ''' KeyDown also fires for navigation keys such as the arrow keys, so just moving the caret
    ''' marks the record as changed.
    ''' </summary>
    Private Sub txtNIF_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNIF.KeyDown
        mFichaChange = True

    End Sub
    ''' <summary>
    ''' Backspace passes through untouched. When text is selected, Space collapses the selection to
    ''' the end and is swallowed. For example, with "ACME" fully selected after focus, pressing
    ''' Space leaves the caret after "E" and inserts nothing, while pressing "X" replaces the field
    ''' with "X".
    ''' </summary>
    Private Sub txtNIF_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNIF.KeyPress
        Dim txt As TextBox
        txt = CType(sender, TextBox)

        mFichaChange = True

        If e.KeyChar = Convert.ToChar(Keys.Back) Then Exit Sub
        If txt.SelectedText.Length > 0 Then

            If e.KeyChar = Convert.ToChar(Keys.Space) Then

                txt.SelectionLength = 0
                txt.SelectionStart = txt.TextLength
                e.Handled = True
            Else

            End If

        Else
        End If

    End Sub

End Class
