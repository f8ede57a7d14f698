Imports System.Reflection

''' <summary>
''' Albaranes (frmFraAlbaran) y Campañas (frmFraCampañas): cada trabajo por sus botones, rejillas y
''' cajas, sobre una base nueva; las ventanas de lista que abren se contestan desde un Timer, como
''' las contestaría el usuario.
''' </summary>
Public Class AlbaranesTests

    ''' <summary>Base nueva con dos tipos de Iva, dos formas de pago, dos productos y un cliente por régimen.</summary>
    Private Shared Sub BaseConDatos()
        BaseDePrueba.Nueva()
        BaseDePrueba.Principal()
        ' Iva holds the rate and its recargo (Rec). The tests read 21 and 5,2 on Tornillo: on 200
        ' that gives 42 of Iva, plus 10,4 of recargo for régimen 2.
        BaseDePrueba.Sql("INSERT INTO Iva(Nombre,Iva,Rec) VALUES ('General',21,5.2),('Reducido',10,1.4)")
        ' The Vencimientos test reads these rows. '30-60' gives 2 payments at 30 and 60 days ('d'
        ' for days). 'Trimestral' gives 3 payments at 1, 2 and 3 months ('m' for months).
        BaseDePrueba.Sql("INSERT INTO FP(Nombre,Plazos,PDias,MDias,DM) VALUES ('30-60',2,30,30,'d'),('Trimestral',3,1,1,'m')")
        BaseDePrueba.Sql("INSERT INTO Familias(Nombre,Nemo) VALUES ('FERR','FE')")
        ' Tornillo is 1 unit at 100 with no discount, on Iva_Id 2. Clavo is 2 units at 10 less
        ' 10%, on Iva_Id 3. The totals asserted below put Iva_Id 2 at 21% and Iva_Id 3 at 10%, so
        ' one Clavo line is 18 + 1,80 = 19,80.
        BaseDePrueba.Sql("INSERT INTO Productos(Codigo,Nombre,Unidades,Precio,Dto,Iva_Id,Fam_Id) VALUES ('TORN00001','Tornillo',1,100,0,2,2),('CLAV00001','Clavo',2,10,10,3,2)")
        ' Client r gets RIva_Id r, so the régimen passed to NuevoAlbaran is also the client's
        ' number. All three clients share FP_Id 1 and carry 'albaran r' as their delivery-note
        ' remark.
        For r As Integer = 1 To 3
            BaseDePrueba.Sql("INSERT INTO Clientes(Codigo,Nombre,Direccion,CodPostal,Poblacion,Provincia,NIF,Telefono1,Telefono2,WWW,Email,FP_Id,RIva_Id,Banco,BIC,IBAN,ObservInt,ObservAlb,ObservFra,ImpAlbValor) " &
                             "VALUES ('CLI00000" & r & "','Cliente " & r & "','Calle','28001','Madrid','Madrid','1111111" & r & "','','','','',1,"& r & ",'Banco','','','interna " & r & "','albaran " & r & "','factura " & r & "',0)")
        Next
        modSyroRex.AbrirBaseDatos()             ' vuelve a leer los tipos de Iva
    End Sub

    ''' <summary>Cuando la ventana que da ventana() se muestre, hace accion con ella.</summary>
    Private Shared Sub AlAbrirse(ByVal ventana As Func(Of Form), ByVal accion As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, also inside the message loop of a window
        ' shown modally. Arming it before the click therefore lets it act on the list while the
        ' click has not yet returned. It polls every 50 ms and keeps polling if the window never
        ' shows.
        Dim t As New Timer With {.Interval = 50}
        ' ventana() is called on every tick rather than once. A My.Forms default instance is
        ' created anew after the previous one is disposed, and the reference test needs the
        ' current one.
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f Is ventana() AndAlso f.Visible Then
                                       ' The timer is stopped before accion runs. A modal window
                                       ' opened by accion keeps the timer ticking, and without the
                                       ' Stop accion would run a second time.
                                       t.Stop()
                                       accion(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>En la rejilla de la lista pone la fila cuya columna vale valor y pulsa Aceptar.</summary>
    Private Shared Sub Aceptar(ByVal rejilla As DataGridView, ByVal columna As String, ByVal valor As String, ByVal boton As ToolStripButton)
        ' Every row is checked and the last match becomes current. With no match, the current cell
        ' stays where it was and Aceptar is pressed anyway.
        For Each fila As DataGridViewRow In rejilla.Rows
            If CStr(fila.Cells(columna).Value) = valor Then rejilla.CurrentCell = fila.Cells(columna)
        Next
        Pulsar(boton)
    End Sub

    Private Shared Sub ElegirCliente(ByVal codigo As String)
        AlAbrirse(AddressOf Clientes, Sub(f) Aceptar(CType(f, frmFraFichaClientes).dgvList, "Codigo", codigo, CType(f, frmFraFichaClientes).mnuFichaAceptar))
    End Sub

    Private Shared Sub ElegirProducto(ByVal codigo As String)
        AlAbrirse(AddressOf Productos, Sub(f) Aceptar(CType(f, frmFraFichaProductos).dgvList, "Codigo", codigo, CType(f, frmFraFichaProductos).mnuFichaAceptar))
    End Sub

    Private Shared Sub ElegirEnListado(ByVal columna As String, ByVal valor As String)
        AlAbrirse(AddressOf Listados, Sub(f) Aceptar(CType(f, frmFraListados).dgvListados, columna, valor, CType(f, frmFraListados).mnuFichaAceptar))
    End Sub

    ''' <summary>Contesta el próximo MsgBox con la respuesta dada.</summary>
    Private Shared Function Contestar(ByVal respuesta As DialogResult) As Timer
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   ' Any visible form whose type name contains MessageBox counts
                                   ' as the box. Setting DialogResult on a modal form closes it
                                   ' with that answer.
                                   If f.GetType().Name.Contains("MessageBox") AndAlso f.Visible Then
                                       t.Stop()
                                       f.DialogResult = respuesta
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        ' The timer is returned so the caller can tell from Enabled turning False that a box was
        ' answered. If no box appears, the timer stays on and answers the next box shown, even in
        ' a later step.
        Return t
    End Function

    ''' <summary>Escribe texto en la celda como el usuario: edita, cambia el texto y termina.</summary>
    Private Shared Sub Escribir(ByVal rejilla As DataGridView, ByVal columna As String, ByVal fila As Integer, ByVal texto As String)
        rejilla.CurrentCell = rejilla(columna, fila)
        ' BeginEdit(True) selects the cell's text, and the editing control takes the new text.
        ' EndEdit then commits it through the cell's own parsing, so numbers are written with the
        ' decimal comma ('2,5') that the labels also show.
        rejilla.BeginEdit(True)
        rejilla.EditingControl.Text = texto
        rejilla.EndEdit()
    End Sub

    ''' <summary>Pulsa la tecla en la caja (levanta su KeyPress, como el teclado).</summary>
    Private Shared Sub Teclear(ByVal caja As Control, ByVal tecla As Char)
        ' OnKeyPress is protected, so it is called by reflection. It raises KeyPress for the
        ' handlers but does not change Text, which is why callers set the text themselves.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(caja, New Object() {New KeyPressEventArgs(tecla)})
    End Sub

    Private Shared Function Clientes() As Form
        ' AlAbrirse finds these windows by reference. The forms under test must open these same
        ' default instances for the answers to reach them.
        Return Global.WindowsApplication1.My.MyProject.Forms.frmFraFichaClientes
    End Function
    Private Shared Function Productos() As Form
        Return Global.WindowsApplication1.My.MyProject.Forms.frmFraFichaProductos
    End Function
    Private Shared Function Listados() As Form
        Return Global.WindowsApplication1.My.MyProject.Forms.frmFraListados
    End Function

    ''' <summary>Un albarán nuevo con el cliente del régimen dado, elegido en su lista.</summary>
    Private Shared Function NuevoAlbaran(ByVal regimen As Integer) As frmFraAlbaran
        Dim f As New frmFraAlbaran()
        ' Show, not ShowDialog, keeps the test running with the form open. The client list is
        ' armed before btnListClientes is clicked, since that click is what opens it.
        f.Show()
        ElegirCliente("CLI00000" & regimen)
        f.btnListClientes.PerformClick()
        Return f
    End Function

    Private Shared Sub AñadirProducto(ByVal f As frmFraAlbaran, ByVal fila As Integer, ByVal codigo As String)
        ' The product chosen in the list goes into the row of the current cell, so the cell is set
        ' first. Calling with fila 1 after fila 0 adds a second line below the first.
        f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", fila)
        ElegirProducto(codigo)
        Pulsar(f.ToolStripButton8)        ' Listado Productos
    End Sub

    <Fact>
    Public Sub NuevoAlbaranGuardaElAlbaranYSusLineas()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(2)
        Assert.Equal("00001", f.txtNumFra.Text)
        Assert.Equal(Now.Date, CDate(f.txtFechaFra.Text))
        Assert.Equal("Cliente 2", f.txtCliNombre.Text)
        Assert.Equal("albaran 2", f.txtObservAlbaranImp.Text)
        AñadirProducto(f, 0, "TORN00001")
        AñadirProducto(f, 1, "TORN00001")
        Escribir(f.dgvDetalles, "Concepto", 2, "Solo texto")
        Pulsar(f.ToolStripButton19)       ' Guardar
        ' Two Tornillos at 100 make 200. Régimen 2 adds 21% Iva and 5,2% recargo: 42 + 10,4 =
        ' 52,4. The Importe is then 200 + 52,4 = 252,4.
        Assert.Equal(52.4, BaseDePrueba.Sql("SELECT CuotaIVA FROM Albaranes WHERE Numero = 1"))
        Assert.Equal(252.4, BaseDePrueba.Sql("SELECT Importe FROM Albaranes WHERE Numero = 1"))
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles"))
        ' The text-only third line is saved as well (3 rows), with 0 units.
        Assert.Equal(0.0, BaseDePrueba.Sql("SELECT Unidades FROM Detalles WHERE Concepto = 'Solo texto'"))
        ' F3 en la rejilla da a la linea el numero de su fila.
        f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", 2)
        ElegirProducto("CLAV00001")
        Tecla(f.dgvDetalles, Keys.F3)
        Assert.Equal(3, CInt(f.dgvDetalles("LineaAlb", 2).Value))
        ' No is armed before Close, so any question shown when the window closes gets No.
        Contestar(DialogResult.No)
        f.Close()
    End Sub

    ''' <summary>Pulsa Guardar y dice si salió un aviso (que contesta Aceptar).</summary>
    Private Shared Function GuardarConAviso(ByVal f As frmFraAlbaran) As Boolean
        Dim t As Timer = Contestar(DialogResult.OK)
        Pulsar(f.ToolStripButton19)
        ' The timer stops itself only when it answered a box, so Enabled being False means a
        ' warning was shown. Stop keeps an unused timer from answering a later box.
        GuardarConAviso = Not t.Enabled
        t.Stop()
    End Function

    <Fact>
    Public Sub GuardarTrasUnGuardadoFallidoGuardaElAlbaran()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        AñadirProducto(f, 0, "TORN00001")
        ' Sin el archivo de la base: se avisa y la ventana sigue.
        Dim archivo As String = modSyroRex.strArchivo
        ' With the file renamed, OleDbConnection.Open finds no file and throws before SQLite is
        ' touched. The file is moved back at once so the later steps find it.
        IO.File.Move(archivo, archivo & ".fuera")
        Dim avisado As Boolean = GuardarConAviso(f)
        IO.File.Move(archivo & ".fuera", archivo)
        Assert.True(avisado)
        ' Las lineas no se graban: el albaran nuevo se deshace y el siguiente Guardar lo graba.
        BaseDePrueba.Sql("CREATE TRIGGER sinLineas BEFORE INSERT ON Detalles BEGIN SELECT RAISE(ABORT, 'sin lineas'); END")
        Assert.True(GuardarConAviso(f))
        BaseDePrueba.Sql("DROP TRIGGER sinLineas")
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Albaranes"))
        ' With the trigger dropped, the same form saves without a warning, and number 1 gets its
        ' one Tornillo line.
        Assert.False(GuardarConAviso(f))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Alb_Id IN (SELECT Alb_Id FROM Albaranes WHERE Numero = 1)"))
        ' Rechazado por su fecha, se guarda con la fecha corregida.
        f.txtFechaFra.Text = CStr(Now.Date.AddYears(1))
        Assert.True(GuardarConAviso(f))
        f.txtFechaFra.Text = CStr(Now.Date)
        f.txtObservAlbaranInt.Text = "corregido"
        Assert.False(GuardarConAviso(f))
        Assert.Equal("corregido", BaseDePrueba.Sql("SELECT ObservAlb FROM Albaranes WHERE Numero = 1"))
        f.Close()
    End Sub


    ''' <summary>Teclea el número en su caja y pulsa Enter.</summary>
    Private Shared Sub AbrirPorNumero(ByVal f As frmFraAlbaran, ByVal numero As Integer)
        f.txtNumFra.Text = CStr(numero)
        ' The text is set first because Teclear raises KeyPress without typing anything. CChar
        ' keeps only the first character, so 12 would send '1'. ChrW(13) is Enter, after which the
        ' asserts show the albarán with that number loaded.
        Teclear(f.txtNumFra, CChar(CStr(numero)))
        Teclear(f.txtNumFra, ChrW(13))
    End Sub

    <Fact>
    Public Sub AbrirPorNumeroEditarLineasYGuardar()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        AñadirProducto(f, 0, "TORN00001")
        AñadirProducto(f, 1, "CLAV00001")
        Escribir(f.dgvDetalles, "Concepto", 2, "Nota")
        Pulsar(f.ToolStripButton19)              ' Guardar el 1
        Pulsar(f.ToolStripButton16)              ' Nuevo
        ElegirCliente("CLI000003")
        f.btnListClientes.PerformClick()
        AñadirProducto(f, 0, "CLAV00001")
        Pulsar(f.ToolStripButton19)              ' Guardar el 2
        ' Each reopen loads the client saved under that number, so moving between 1 and 2 replaces
        ' the form's data both ways.
        AbrirPorNumero(f, 1)
        Assert.Equal("Cliente 1", f.txtCliNombre.Text)
        AbrirPorNumero(f, 2)
        Assert.Equal("Cliente 3", f.txtCliNombre.Text)
        AbrirPorNumero(f, 1)
        f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", 2)
        Pulsar(f.ToolStripButton6)               ' Mover Arriba: Tornillo, Nota, Clavo
        f.dgvDetalles.CurrentCell = f.dgvDetalles("Concepto", 0)
        Pulsar(f.ToolStripButton5)               ' Eliminar Fila: Nota, Clavo
        Pulsar(f.ToolStripButton2)               ' Insertar Fila: (vacía), Nota, Clavo
        Pulsar(f.ToolStripButton19)
        Assert.Equal("Nota", BaseDePrueba.Sql("SELECT Concepto FROM Detalles WHERE Alb_Id = 1 AND LineaAlb = 1"))
        Assert.Equal("Clavo", BaseDePrueba.Sql("SELECT Concepto FROM Detalles WHERE Alb_Id = 1 AND LineaAlb = 2"))
        Assert.Equal(2L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Alb_Id = 1"))
        ' Only Clavo is left priced: 2 × 10 less 10% = 18, plus 10% Iva (1,80) = 19,8. Client 1
        ' pays no recargo.
        Assert.Equal(19.8, BaseDePrueba.Sql("SELECT Importe FROM Albaranes WHERE Numero = 1"))
        AbrirPorNumero(f, 2)
        Pulsar(f.ToolStripButton4)               ' Borrar Todo
        Pulsar(f.ToolStripButton19)
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Alb_Id = 2"))
        Assert.Equal(0.0, BaseDePrueba.Sql("SELECT Importe FROM Albaranes WHERE Numero = 2"))
        f.Close()
    End Sub

    <Fact>
    Public Sub EliminarAlbaranBorraElAlbaranYSusLineas()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        AñadirProducto(f, 0, "TORN00001")
        Escribir(f.dgvDetalles, "Concepto", 1, "Nota")
        Pulsar(f.ToolStripButton19)
        ' Yes answers the question shown by Eliminar. Both counts below then show the header and
        ' its lines gone.
        Contestar(DialogResult.Yes)
        Pulsar(f.ToolStripButton20)              ' Eliminar
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Albaranes"))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles"))
        f.Close()
    End Sub

    <Fact>
    Public Sub CampañasSeCreanEditanYBorranSinTocarLasLineasDeOtra()
        BaseConDatos()
        Dim c As New frmFraCampañas()
        c.Show()
        For Each nombre As String In {"Uno", "Dos"}
            Pulsar(c.mnuFichaNuevo)
            c.txtFicha.Text = nombre
            Pulsar(c.mnuFichaGuardar)
        Next
        Assert.Equal(2L, BaseDePrueba.Sql("SELECT count(*) FROM CFra"))
        Assert.Equal(2, c.dgvList.RowCount)
        ' Lineas de Uno: un producto y un texto para Facturas.
        c.dgvList.CurrentCell = c.dgvList("Nombre", 0)
        ' Tab 1 shows the lines of the campaign selected in dgvList on tab 0.
        c.TabControl1.SelectedIndex = 1
        Pulsar(c.mnuDetAdd)
        c.dgvDetalles.CurrentCell = c.dgvDetalles("Concepto", 0)
        ElegirProducto("TORN00001")
        Pulsar(c.mnuDetListProd)
        Escribir(c.dgvDetalles, "Unidades", 0, "2")
        Escribir(c.dgvDetalles, "Concepto", 1, "Texto uno")
        c.dgvDetalles.CurrentCell = c.dgvDetalles("Doc", 1)
        c.dgvDetalles.BeginEdit(True)
        ' The key goes to the cell's editing control. The value stored is 'F', in upper case, as
        ' the assertion below shows.
        Teclear(c.dgvDetalles.EditingControl, "f"c)
        Pulsar(c.mnuFichaGuardar)
        ' Lineas de Dos, guardadas después.
        Contestar(DialogResult.No)
        c.TabControl1.SelectedIndex = 0
        c.dgvList.CurrentCell = c.dgvList("Nombre", 1)
        c.TabControl1.SelectedIndex = 1
        Pulsar(c.mnuDetAdd)
        c.dgvDetalles.CurrentCell = c.dgvDetalles("Concepto", 0)
        ElegirProducto("CLAV00001")
        Pulsar(c.mnuDetListProd)
        Pulsar(c.mnuFichaGuardar)
        Assert.Equal(200.0, BaseDePrueba.Sql("SELECT Importe FROM CDFra WHERE CFra_Id = 1 AND Linea = 1"))
        Assert.Equal("F", BaseDePrueba.Sql("SELECT Doc FROM CDFra WHERE CFra_Id = 1 AND Concepto = 'Texto uno'"))
        Assert.Equal(2L, BaseDePrueba.Sql("SELECT count(*) FROM CDFra WHERE CFra_Id = 1"))
        Assert.Equal("Clavo", BaseDePrueba.Sql("SELECT Concepto FROM CDFra WHERE CFra_Id = 2"))
        ' Editar Dos y borrarla.
        Escribir(c.dgvDetalles, "Unidades", 0, "5")
        Pulsar(c.mnuFichaGuardar)
        Assert.Equal(45.0, BaseDePrueba.Sql("SELECT Importe FROM CDFra WHERE CFra_Id = 2"))
        Pulsar(c.mnuFichaEliminar)
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM CFra"))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM CDFra WHERE CFra_Id = 2"))
        Assert.Equal(1, c.dgvList.RowCount)
        ' Una campaña sin lineas también se borra.
        Contestar(DialogResult.No)
        Pulsar(c.mnuFichaNuevo)
        c.txtFicha.Text = "Vacia"
        Pulsar(c.mnuFichaGuardar)
        ' Going to tab 0 and back to tab 1 shows the new campaign, which has no lines, before
        ' Eliminar is pressed.
        c.TabControl1.SelectedIndex = 0
        c.TabControl1.SelectedIndex = 1
        Pulsar(c.mnuFichaEliminar)
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM CFra WHERE Nombre = 'Vacia'"))
        c.Close()
        ' Desde el menú: Uno se activa en Albaranes, la marca sigue tras guardar sus lineas y se
        ' escribe al salir.
        AlAbrirse(Function() Global.WindowsApplication1.My.MyProject.Forms.frmFraCampañas,
                  Sub(f)
                      Dim v As frmFraCampañas = CType(f, frmFraCampañas)
                      Pulsar(v.btnDocAlbaran)
                      v.TabControl1.SelectedIndex = 1
                      ' Row 0 is Uno's first line. The 3 units entered here are what the assertion
                      ' reads after the window has closed.
                      Escribir(v.dgvDetalles, "Unidades", 0, "3")
                      Pulsar(v.mnuFichaGuardar)
                      Pulsar(v.mnuFichaSalir)
                  End Sub)
        ' The menu opens the default frmFraCampañas instance, which the AlAbrirse action drives
        ' and closes with mnuFichaSalir. The asserts that follow read what it saved.
        Global.WindowsApplication1.My.MyProject.Forms.MDIFra.mnuFactCampañas.PerformClick()
        Assert.Equal(3.0, BaseDePrueba.Sql("SELECT Unidades FROM CDFra WHERE CFra_Id = 1 AND Linea = 1"))
        Assert.Equal("A", BaseDePrueba.Sql("SELECT Doc FROM CFra WHERE Nombre = 'Uno'"))
    End Sub

    <Fact>
    Public Sub CampañaConF3CalculaElImporteAvisaDeUnFalloYPideGuardarAlSalir()
        BaseConDatos()
        BaseDePrueba.Sql("INSERT INTO CFra(Nombre,Doc) VALUES ('Uno','A')")
        ' Campaign Uno has one Tornillo line at 100. The F3 below replaces that line with Clavo.
        BaseDePrueba.Sql("INSERT INTO CDFra(CFra_Id,Linea,Doc,Fam_Id,Prod_Id,Concepto,Unidades,Precio,Dto,Importe,Iva_Id) VALUES (1,1,'T',2,2,'Tornillo',1,100,0,100,2)")
        Dim c As New frmFraCampañas()
        c.Show()
        c.TabControl1.SelectedIndex = 1
        c.dgvDetalles.CurrentCell = c.dgvDetalles("Concepto", 0)
        ElegirProducto("CLAV00001")
        Tecla(c.dgvDetalles, Keys.F3)
        ' 18 = 2 units × 10 less 10%. The units are Clavo's own 2 from Productos, not the 1 the
        ' line held.
        Assert.Equal(18.0, CDbl(c.dgvDetalles("Importe", 0).Value))
        ' Una linea que la base no acepta se avisa.
        BaseDePrueba.Sql("CREATE TRIGGER sinLineas BEFORE UPDATE ON CDFra BEGIN SELECT RAISE(ABORT, 'sin lineas'); END")
        Dim t As Timer = Contestar(DialogResult.OK)
        Pulsar(c.mnuFichaGuardar)
        Dim avisado As Boolean = Not t.Enabled
        t.Stop()
        BaseDePrueba.Sql("DROP TRIGGER sinLineas")
        Assert.True(avisado)
        ' Al salir se ofrece guardar la linea elegida con F3.
        t = Contestar(DialogResult.Yes)
        c.Close()
        t.Stop()
        Assert.Equal(18.0, BaseDePrueba.Sql("SELECT Importe FROM CDFra WHERE Concepto = 'Clavo'"))
    End Sub

    <Fact>
    Public Sub AñadirCampañasActivasYPorListadoSumanASusTotales()
        BaseConDatos()
        BaseDePrueba.Sql("INSERT INTO CFra(Nombre,Doc) VALUES ('Activa','A'),('Otra','F')")
        BaseDePrueba.Sql("INSERT INTO CDFra(CFra_Id,Linea,Doc,Fam_Id,Prod_Id,Concepto,Unidades,Precio,Dto,Importe,Iva_Id) VALUES " &
                         "(1,1,'T',2,3,'Clavo',2,10,10,18,3),(1,2,'A',1,1,'Regalo',0,0,0,0,1),(2,1,'T',2,2,'Tornillo',1,100,0,100,2)")
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        ' Only Activa has Doc 'A'. Its Clavo line gives 18 + 10% = 19,80, and the Regalo line adds
        ' 0.
        Pulsar(f.ToolStripButton10)              ' Añadir Campañas Activas
        Assert.Equal("19,80", f.lblTotalFra.Text)
        ElegirEnListado("Nombre", "Otra")
        Pulsar(f.ToolStripButton9)               ' Listado de Campañas
        ' Otra's Tornillo adds 100 + 21% = 121, so 19,80 + 121 = 140,80. The saved Importe below
        ' matches this.
        Assert.Equal("140,80", f.lblTotalFra.Text)
        Pulsar(f.ToolStripButton19)
        Assert.Equal(140.8, BaseDePrueba.Sql("SELECT Importe FROM Albaranes WHERE Numero = 1"))
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Doc = 'A'"))
        f.Close()
    End Sub

    ' --- Reglas en las que descansan los trabajos ---

    <Fact>
    Public Sub ImporteDeLineaConDescuentoYTotalesRedondeados()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        AñadirProducto(f, 0, "TORN00001")
        Escribir(f.dgvDetalles, "Unidades", 0, "3")
        Escribir(f.dgvDetalles, "Precio", 0, "2,5")
        Escribir(f.dgvDetalles, "Dto", 0, "10")
        ' 3 × 2,5 = 7,5, less 10% = 6,75.
        Assert.Equal(6.75, f.dgvDetalles("Importe", 0).Value)
        Assert.Equal("1,42", f.lblIva.Text)                ' 6,75 x 21% = 1,4175
        ' 6,75 + 1,42 = 8,17. Client 1 pays no recargo.
        Assert.Equal("8,17", f.lblTotalFra.Text)
        Contestar(DialogResult.No)
        f.Close()
    End Sub

    <Fact>
    Public Sub IvaYRecargoSegunRegimenConDosLineasAlMismoTipo()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        ' Each case gives the régimen, the Iva shown, and the recargo in the first dgvIvas row.
        ' Two Tornillos make 200. Régimen 1 gives 42,00 at 21% with no recargo. Régimen 2 adds
        ' 5,2% (10,4) for 52,40. Régimen 3 charges neither.
        For Each caso As Object() In {New Object() {1, "42,00", 0.0}, New Object() {2, "52,40", 10.4}, New Object() {3, "0,00", 0.0}}
            ElegirCliente("CLI00000" & CInt(caso(0)))
            f.btnListClientes.PerformClick()
            AñadirProducto(f, 0, "TORN00001")
            AñadirProducto(f, 1, "TORN00001")
            Assert.Equal(CStr(caso(1)), f.lblIva.Text)
            Assert.Equal(CDbl(caso(2)), CDbl(f.dgvIvas("cRec", 0).Value))
            ' No is armed before Nuevo, so any question it raises gets No, nothing is saved, and
            ' the next case starts empty.
            Contestar(DialogResult.No)
            Pulsar(f.ToolStripButton16)          ' Nuevo, sin guardar
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub VencimientosSegunFormaDePago()
        BaseConDatos()
        Dim f As frmFraAlbaran = NuevoAlbaran(1)
        AñadirProducto(f, 0, "TORN00001")             ' 121,00
        Dim hoy As Date = Now.Date
        f.TabControl1.SelectedIndex = 1               ' Iva - Vtos
        ElegirEnListado("Nombre", "30-60")
        f.btnListFP.PerformClick()
        ' 121,00 is split into two payments at 30 and 60 days, 60,50 each.
        Assert.Equal(2, f.dgvVtos.RowCount)
        Assert.Equal(hoy.AddDays(30), f.dgvVtos("FechaVto", 0).Value)
        Assert.Equal(hoy.AddDays(60), f.dgvVtos("FechaVto", 1).Value)
        Assert.Equal(60.5, f.dgvVtos("ImpVto", 1).Value)
        ElegirEnListado("Nombre", "Trimestral")
        f.btnListFP.PerformClick()
        ' There are three payments, at 1, 2 and 3 months. 121 / 3 = 40,333 is shown as 40,33, and
        ' the last payment of 40,34 equals 121 − 2 × 40,33.
        Assert.Equal(3, f.dgvVtos.RowCount)
        Assert.Equal(hoy.AddMonths(1), f.dgvVtos("FechaVto", 0).Value)
        Assert.Equal(hoy.AddMonths(3), f.dgvVtos("FechaVto", 2).Value)
        Assert.Equal(40.33, f.dgvVtos("ImpVto", 0).Value)
        Assert.Equal(40.34, f.dgvVtos("ImpVto", 2).Value)
        Contestar(DialogResult.No)
        f.Close()
    End Sub

End Class
