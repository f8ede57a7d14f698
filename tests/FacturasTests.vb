Imports Formas = WindowsApplication1.My.MyProject
''' <summary>
''' Facturas: la ventana de Facturas, Facturar Albaranes, Facturar/Quitar desde la ventana de
''' Albaranes, y lo que dejan FacturarAlbaran, QuitFacturarAlbaran y los Eliminar.
''' </summary>
Public Class FacturasTests

    ' Iva 2 = 21 % con recargo 5,2; Iva 3 = 10 % con 1,4. FP 2 = tres plazos a 30 días, FP 3 =
    ' dos plazos mensuales. Cliente 1 régimen normal con FP 2, cliente 2 recargo con Contado.
    Private Shared Sub Sembrar()
        ' Starts from a fresh database; AbrirBaseDatos runs again after the inserts so whatever it
        ' loads reflects the seeded rows.
        BaseDePrueba.Nueva()
        ' Products rows are inserted without a column list, so their values must follow the
        ' table's column order from Facturas.sql.
        For Each s As String In {
            "INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec) VALUES (2, 'General', 21, 5.2)",
            "INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec) VALUES (3, 'Reducido', 10, 1.4)",
            "INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM) VALUES (2, '30-60-90', 3, 30, 30, 'D')",
            "INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM) VALUES (3, 'Meses', 2, 1, 1, 'M')",
            "INSERT INTO Familias (Fam_Id, Nombre, Nemo) VALUES (2, 'PROD', 'PR')",
            "INSERT INTO Productos VALUES (2, 'TOR000000', 'Tornillo', 1, 10, 0, 2, 2)",
            "INSERT INTO Clientes (Cl_Id, Codigo, Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, Banco, FP_Id, RIva_Id, ObservAlb, ObservFra) VALUES (1, 'ANA000000', 'Ana', 'C/ 1', '28001', 'Madrid', 'Madrid', '1A', '', '', '', 2, 1, '', '')",
            "INSERT INTO Clientes (Cl_Id, Codigo, Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, Telefono1, Telefono2, Banco, FP_Id, RIva_Id, ObservAlb, ObservFra) VALUES (2, 'REC000000', 'Ramon', 'C/ 2', '28002', 'Madrid', 'Madrid', '2B', '', '', '', 1, 2, '', '')"}
            BaseDePrueba.Sql(s)
        Next
        modSyroRex.AbrirBaseDatos()
    End Sub

    ' Un albarán guardado, sin facturar: cada línea es (Iva_Id, Importe).
    Private Shared Sub Albaran(ByVal numero As Long, ByVal fecha As Date, ByVal cliente As Long, ByVal ParamArray lineas()() As Double)
        ' FP and RIva_Id follow the seeded clients: client 1 gets FP 2, any other client FP 1, and
        ' RIva_Id equals the client id.
        Dim fp As Long = If(cliente = 1, 2, 1)
        ' The header Importe is the plain sum of line amounts, with Base, IVA and CuotaIVA left at
        ' zero; for {2, 10}, {3, 10} it is 20.
        Dim total As Double = 0
        For Each l As Double() In lineas
            total += l(1)
        Next
        ' Str always writes a period as decimal separator, so amounts stay valid SQL whatever the
        ' current culture.
        BaseDePrueba.Sql("INSERT INTO Albaranes (Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Importe, FP_Id, RIva_Id, FraNum) VALUES (" &
                         numero & ", '" & fecha.ToString("yyyy-MM-dd") & " 00:00:00', " & cliente & ", 0, 0, 0, " & Str(total) & ", " & fp & ", " & cliente & ", 0)")
        ' The new Alb_Id is found by Numero, so each albarán number must be unique within a test.
        Dim id As Object = BaseDePrueba.Sql("SELECT Alb_Id FROM Albaranes WHERE Numero = " & numero)
        For i As Integer = 0 To lineas.Length - 1
            ' Each line is one unit at a price equal to its amount, with no discount, numbered
            ' from 1 in LineaAlb.
            BaseDePrueba.Sql("INSERT INTO Detalles (Alb_Id, LineaAlb, Doc, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id) VALUES (" &
                             id & ", " & (i + 1) & ", 'T', 2, 2, 'Tornillo', 1, " & Str(lineas(i)(1)) & ", 0, " & Str(lineas(i)(1)) & ", " & lineas(i)(0) & ")")
        Next
    End Sub

    Private Shared Function Facturar(ByVal numAlb As Long, Optional ByVal numFra As Long = 0, Optional ByVal tipo As FechaFra = FechaFra.FechaAlbaran, Optional ByVal fecha As Date = Nothing) As Long
        ' The number passed in is returned as given, so with the default 0 the caller gets 0
        ' rather than the number assigned.
        modSyroRex.FacturarAlbaran(numAlb, numFra, tipo, fecha, False, False, True, False)
        Return numFra
    End Function

    Private Shared Function Num(ByVal consulta As String) As Double
        ' Rounding to two decimals lets floating results from SQLite compare exactly with literals
        ' such as 25.24.
        Return Math.Round(CDbl(BaseDePrueba.Sql(consulta)), 2)
    End Function

    ' Una línea de producto tecleada: el listado de productos llena la fila y Unidades se edita.
    Private Shared Sub Linea(ByVal f As frmFraFactura, ByVal fila As Integer, ByVal ivaId As Integer, ByVal iva As Double, ByVal precio As Double)
        ' Cells are filled directly; only Unidades goes through an edit, so the grid's editing
        ' events run and the totals are recomputed.
        Dim g As DataGridView = f.dgvDetalles
        g("Fam_Id", fila).Value = 2 : g("Fam", fila).Value = "PROD" : g("Prod_Id", fila).Value = 2
        g("Codigo", fila).Value = "TOR000000" : g("Concepto", fila).Value = "Tornillo"
        g("Precio", fila).Value = precio : g("Dto", fila).Value = 0 : g("Iva_Id", fila).Value = ivaId : g("Iva", fila).Value = iva
        ' BeginEdit needs Unidades as current cell, and EditingControl exists only between
        ' BeginEdit and EndEdit.
        g.CurrentCell = g("Unidades", fila)
        g.BeginEdit(False)
        g.EditingControl.Text = "1"
        g.EndEdit()
    End Sub

    ' Teclea el número en la casilla Factura Nº y pulsa Intro, como el usuario.
    Private Shared Function AbrirFactura(ByVal numero As Long) As frmFraFactura
        ' Principal leaves the main window visible with no child windows, so the menu opens the
        ' default frmFraFactura instance.
        BaseDePrueba.Principal()
        Formas.Forms.MDIFra.mnuFactFacturas.PerformClick()
        Dim f As frmFraFactura = Formas.Forms.frmFraFactura
        f.txtNumFra.Text = CStr(numero)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Enter is raised through the protected OnKeyDown and OnKeyPress by reflection, so both
        ' handlers run as for a real keystroke; ChrW(13) is the Enter character.
        GetType(Control).GetMethod("OnKeyDown", flags).Invoke(f.txtNumFra, {New KeyEventArgs(Keys.Return)})
        GetType(Control).GetMethod("OnKeyPress", flags).Invoke(f.txtNumFra, {New KeyPressEventArgs(ChrW(13))})
        Return f
    End Function

    ' Acepta cada aviso que salga hasta que se pare el Timer.
    Private Shared Function Avisos() As Timer
        ' Runs every 50 ms until the caller stops it, so it must be started before the action that
        ' shows the message.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each v As Form In Application.OpenForms
                                   ' Setting DialogResult on a modal box closes it as if OK were
                                   ' pressed; Exit For handles one box per tick.
                                   If v.GetType().Name.Contains("MessageBox") AndAlso v.Visible Then v.DialogResult = DialogResult.OK : Exit For
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ' Cuando se abra la ficha de productos como lista, elige el del código dado.
    Private Shared Sub ElegirProducto(ByVal codigo As String)
        ' Polls until the product list is visible, so it must be armed before the caller opens the
        ' list.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim p As frmFraFichaProductos = Formas.Forms.frmFraFichaProductos
                               If Not p.Visible Then Return
                               ' Stopping first keeps the tick from running again while the list
                               ' is being accepted.
                               t.Stop()
                               For Each fila As DataGridViewRow In p.dgvList.Rows
                                   ' If no row has the code, the current cell stays where it was
                                   ' and that product is accepted.
                                   If CStr(fila.Cells("Codigo").Value) = codigo Then p.dgvList.CurrentCell = fila.Cells("Codigo")
                               Next
                               Pulsar(p.mnuFichaAceptar)
                           End Sub
        t.Start()
    End Sub

    '---------------------------------------------------------------- trabajos

    <Fact>
    Public Sub UnaFacturaSeAbrePorNumeroSeLeAñadenLineasYSeGuarda()
        Sembrar()
        ' Ramon pays recargo: 10 + 2,10 IVA + 0,52 recargo = 12,62, shown with a comma as the
        ' current culture formats it.
        Albaran(1, DateSerial(Now.Year, 1, 10), 2, {2, 10})     ' Ramon, recargo, Contado
        Facturar(1)
        Dim f As frmFraFactura = AbrirFactura(1)
        Assert.Equal("12,62", f.lblTotalFra.Text)
        ' With chkVtos checked the save is expected to rebuild the receipts, so the single Contado
        ' receipt takes the new total.
        f.chkVtos.Checked = True
        Pulsar(f.mnuDetAdd)
        ' The added line is another 10 at 21 % with recargo, so lblIva, which includes recargo,
        ' doubles to 5,24 and the total reaches 25,24.
        Linea(f, f.dgvDetalles.RowCount - 1, 2, 21, 10)
        Assert.Equal("5,24", f.lblIva.Text)
        Pulsar(f.mnuFichaGuardar)
        Assert.Equal(25.24, Num("SELECT Importe FROM Facturas WHERE Numero = 1"))
        ' Three detail rows: the albarán's heading line, its product line and the line just added.
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Fra_Id = 1"))
        Assert.Equal(25.24, Num("SELECT Importe FROM Recibos WHERE Fra_Id = 1 AND Numero = 'FRA 0001' AND Cl_Id = 2"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AñadirYQuitarUnAlbaranDejanLaFacturaComoEstaba()
        Sembrar()
        ' Client 1 uses FP 2, three receipts per invoice; 10 at 21 % is 12,10 and 100 is 121,00,
        ' together 133,10.
        Albaran(1, DateSerial(Now.Year, 1, 10), 1, {2, 10})
        Albaran(2, DateSerial(Now.Year, 1, 10), 1, {2, 100})
        Facturar(1)
        ' Amounts and due dates of every receipt are kept so that, after albarán 2 is taken out,
        ' they can be compared exactly.
        Dim antes As String = CStr(BaseDePrueba.Sql("SELECT group_concat(Importe || ' ' || Vto, '|') FROM Recibos"))
        Facturar(2, 1)                                  ' lo que hace Añadir con el albarán elegido
        Dim f As frmFraFactura = AbrirFactura(1)
        ' Row 2 is albarán 2's heading line, after albarán 1's heading and product line.
        Assert.Equal("Albaran 2 de 10/01/" & Now.Year, f.dgvDetalles("Concepto", 2).Value)
        Assert.Equal("133,10", f.lblTotalFra.Text)
        Assert.Equal(133.1, Num("SELECT sum(Importe) FROM Recibos"))
        f.chkVtos.Checked = True
        ' Row 1 of the albaranes grid is albarán 2, the one to take out.
        f.dgvAlbaranes.CurrentCell = f.dgvAlbaranes("Numero", 1)
        Pulsar(f.btnQuitarAlbaran)
        Assert.Equal(0.0, Num("SELECT FraNum FROM Albaranes WHERE Numero = 2"))
        Assert.Equal(12.1, Num("SELECT Importe FROM Facturas WHERE Numero = 1"))
        Assert.Equal(antes, CStr(BaseDePrueba.Sql("SELECT group_concat(Importe || ' ' || Vto, '|') FROM Recibos")))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Concepto LIKE 'Albaran 2%'"))
        f.Close()
    End Sub

    <Fact>
    Public Sub FacturarAlbaranesAgrupaPorClienteYNumeraDesdeElDado()
        Sembrar()
        ' Iva 1 is the Exento default, so no tax is added and the list totals 60,00.
        Albaran(1, DateSerial(Now.Year, 3, 1), 1, {1, 10})
        Albaran(2, DateSerial(Now.Year, 3, 2), 2, {1, 20})
        Albaran(3, DateSerial(Now.Year, 3, 3), 1, {1, 30})
        BaseDePrueba.Principal()
        Formas.Forms.MDIFra.mnuFactFacturarAlbaranes.PerformClick()
        Dim f As frmFraFacturarAlbaranes = Formas.Forms.frmFraFacturarAlbaranes
        f.chkNoFacturados.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("60,00", f.lblImporte.Text)
        f.chkNumFactura.Checked = True
        f.txtNumFactura.Text = "10"
        f.chkAgruparClientes.Checked = True
        f.btnFacturarAlbaranes.PerformClick()
        ' Grouped by client, albaranes 1 and 3 of client 1 share invoice 10 and client 2 gets 11;
        ' numbers are read in albarán order.
        Assert.Equal("10 11 10", CStr(BaseDePrueba.Sql("SELECT group_concat(FraNum, ' ') FROM (SELECT FraNum FROM Albaranes ORDER BY Numero)")))
        ' Invoice 10 holds 10 + 30.
        Assert.Equal(40.0, Num("SELECT Importe FROM Facturas WHERE Numero = 10"))
        Assert.Equal(2, f.dgvFacturas.RowCount)
        f.Close()
    End Sub

    <Fact>
    Public Sub UnAlbaranYaFacturadoEnLaListaNoLlevaLosSiguientesAOtraFactura()
        Sembrar()
        Albaran(1, DateSerial(Now.Year, 3, 1), 1, {1, 10})
        Albaran(2, DateSerial(Now.Year, 3, 2), 1, {1, 20})
        Albaran(3, DateSerial(Now.Year, 3, 3), 1, {1, 30})
        Facturar(1)                                     ' factura 1
        BaseDePrueba.Principal()
        Formas.Forms.MDIFra.mnuFactFacturarAlbaranes.PerformClick()
        Dim f As frmFraFacturarAlbaranes = Formas.Forms.frmFraFacturarAlbaranes
        ' Albaranes already invoiced are listed too, so albarán 1, in invoice 1, reaches the
        ' invoicing step.
        f.chkNoFacturados.Checked = False
        f.btnMostrar.PerformClick()
        f.chkNumFactura.Checked = True
        f.txtNumFactura.Text = "5"
        f.chkAgruparClientes.Checked = False
        f.btnFacturarAlbaranes.PerformClick()
        ' Albarán 1 keeps invoice 1 and uses no number; albaranes 2 and 3 take 5 and 6 instead of
        ' joining invoice 1.
        Assert.Equal("1 5 6", CStr(BaseDePrueba.Sql("SELECT group_concat(FraNum, ' ') FROM (SELECT FraNum FROM Albaranes ORDER BY Numero)")))
        f.Close()
    End Sub

    <Fact>
    Public Sub FacturarAlbaranesSinNumeroNumeraCadaFacturaComoNueva()
        Sembrar()
        Albaran(1, DateSerial(Now.Year, 3, 2), 1, {1, 10})
        Albaran(2, DateSerial(Now.Year, 3, 3), 2, {1, 20})
        BaseDePrueba.Principal()
        Formas.Forms.MDIFra.mnuFactFacturarAlbaranes.PerformClick()
        Dim f As frmFraFacturarAlbaranes = Formas.Forms.frmFraFacturarAlbaranes
        ' Without a starting number the invoices are numbered 1 to 4, continuing across both
        ' passes.
        f.chkNumFactura.Checked = False
        ' FechaIntro makes every invoice take the typed date, even one earlier than its albaranes.
        f.cmbTipoFecha.SelectedIndex = FechaFra.FechaIntro
        For Each agrupar As Boolean In {True, False}     ' agrupando y sin agrupar, la fecha tecleada
            If Not agrupar Then
                ' These albaranes are created only after the first pass has invoiced albaranes 1
                ' and 2, so the second pass has new ones to invoice.
                Albaran(3, DateSerial(Now.Year, 3, 5), 1, {1, 10})
                Albaran(4, DateSerial(Now.Year, 3, 6), 2, {1, 20})
            End If
            ' Dates are typed day first; Facturas.Fecha is stored as yyyy-MM-dd, so substr(Fecha,
            ' 6, 5) below yields month-day.
            f.txtFechaFra.Text = If(agrupar, "01/03/", "04/03/") & Now.Year
            f.chkAgruparClientes.Checked = agrupar
            f.btnMostrar.PerformClick()
            f.btnFacturarAlbaranes.PerformClick()
        Next
        Assert.Equal("1 2 3 4", CStr(BaseDePrueba.Sql("SELECT group_concat(FraNum, ' ') FROM (SELECT FraNum FROM Albaranes ORDER BY Numero)")))
        Assert.Equal("03-01|03-01|03-04|03-04", CStr(BaseDePrueba.Sql("SELECT group_concat(substr(Fecha, 6, 5), '|') FROM (SELECT Fecha FROM Facturas ORDER BY Numero)")))
        f.Close()
    End Sub

    <Fact>
    Public Sub LasLineasRehacenLosTotalesAlBorrarAlPonerTextoYConLasCampañas()
        Sembrar()
        BaseDePrueba.Sql("INSERT INTO Productos VALUES (3, 'NOT000000', 'Nota', 0, 0, 0, 1, 1)")
        BaseDePrueba.Sql("INSERT INTO CFra (CFra_Id, Nombre, Doc) VALUES (1, 'Verano', 'F')")
        ' Campaign 1 holds one Tornillo line of 10 at Iva 2, the line that processing campaigns
        ' brings back as 12,10.
        BaseDePrueba.Sql("INSERT INTO CDFra (CFra_Id, Linea, Doc, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id) VALUES (1, 1, 'F', 2, 2, 'Tornillo', 1, 10, 0, 10, 2)")
        BaseDePrueba.Principal()
        Formas.Forms.MDIFra.mnuFactFacturas.PerformClick()
        Dim f As frmFraFactura = Formas.Forms.frmFraFactura
        Dim g As DataGridView = f.dgvDetalles
        Linea(f, 0, 2, 21, 10)
        ' 10 plus 21 % gives 12,10.
        Assert.Equal("12,10", f.lblTotalFra.Text)
        g.CurrentCell = g("Unidades", 0)
        ' Delete on Unidades clears the quantity, bringing the total to zero.
        Tecla(g, Keys.Delete)
        Assert.Equal("0,00", f.lblTotalFra.Text)
        Linea(f, 0, 2, 21, 10)
        ' With Concepto current, the product chosen from the list replaces the line's product.
        g.CurrentCell = g("Concepto", 0)
        ' The timer must be armed before Pulsar opens the product list.
        ElegirProducto("NOT000000")
        Pulsar(f.mnuDetListProd)
        Assert.Equal("Nota", g("Concepto", 0).Value)
        ' The Nota line adds nothing to the total.
        Assert.Equal("0,00", f.lblTotalFra.Text)
        Pulsar(f.mnuDetProcCampañas)
        Assert.Equal("12,10", f.lblTotalFra.Text)
        ' Any message box shown when the unsaved invoice is closed is accepted.
        Dim t As Timer = Avisos()                       ' se cierra sin guardar
        f.Close()
        t.Stop()
    End Sub

    <Fact>
    Public Sub NuevoConDatosNoDejaRecibosSinFacturaNiTocaOtraFactura()
        Sembrar()
        Albaran(1, DateSerial(Now.Year, 1, 10), 2, {2, 10})
        Facturar(1)
        Dim f As frmFraFactura = AbrirFactura(1)        ' los recibos de la factura 1 a la vista
        Dim g As DataGridView = f.dgvDetalles
        ' Row 1 is the albarán's product line; row 0 is its heading.
        g.CurrentCell = g("Unidades", 1)                 ' línea del albarán
        Tecla(g, Keys.Delete)
        ' Lines that come from an albarán ignore Delete, so the quantity stays 1.
        Assert.Equal("1", CStr(g("Unidades", 1).Value))
        Dim t As Timer = Avisos()
        Pulsar(f.mnuFichaNuevoD)
        f.txtNumFra.Text = "1"                          ' ya existe
        ' Number 1 is taken, so this save is refused with a message and must leave no receipts
        ' without an invoice.
        Pulsar(f.mnuFichaGuardar)
        f.txtNumFra.Text = "2"
        ' Number 2 is free and the save succeeds; invoice 1 stays as it was.
        Pulsar(f.mnuFichaGuardar)
        t.Stop()
        Assert.Equal("1 2", CStr(BaseDePrueba.Sql("SELECT group_concat(Numero, ' ') FROM (SELECT Numero FROM Facturas ORDER BY Numero)")))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Fra_Id IS NULL"))
        f.Close()
    End Sub

    <Fact>
    Public Sub UnaFacturaQueNoSePudoGuardarSeGuardaAlVolverLaBase()
        Sembrar()
        Albaran(1, DateSerial(Now.Year, 1, 10), 2, {2, 10})
        Facturar(1)
        Dim f As frmFraFactura = AbrirFactura(1)
        f.txtObservFacturaInt.Text = "Revisada"
        Dim base As String = modSyroRex.strArchivo
        ' Moving the file away makes the first save fail; Avisos accepts the message it shows.
        IO.File.Move(base, base & ".fuera")             ' la base no está al guardar
        Dim t As Timer = Avisos()
        Pulsar(f.mnuFichaGuardar)
        IO.File.Move(base & ".fuera", base)
        ' With the file back, the second save must still carry the observation typed before the
        ' failure.
        Pulsar(f.mnuFichaGuardar)
        t.Stop()
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Facturas WHERE Numero = 1 AND ObservFra = 'Revisada'"))
        f.Close()
    End Sub

    '---------------------------------------------------------------- reglas

    <Fact>
    Public Sub LasTresReglasDeFecha()
        Sembrar()
        ' Albaranes are dated out of order so each rule has a case: albarán 2 is older than
        ' invoice 1, and albarán 4 older than invoice 3's typed date.
        Albaran(1, DateSerial(Now.Year, 4, 10), 1, {1, 10})
        Albaran(2, DateSerial(Now.Year, 4, 5), 1, {1, 10})
        Albaran(3, DateSerial(Now.Year, 4, 20), 1, {1, 10})
        Albaran(4, DateSerial(Now.Year, 4, 21), 1, {1, 10})
        Facturar(1)                                                                   ' su fecha
        ' Albarán 2's date, 5 April, is before invoice 1's 10 April, so the invoice takes 10
        ' April.
        Facturar(2, 0, FechaFra.FechaAlbaran)                                         ' nunca antes de la última
        Facturar(3, 0, FechaFra.FechaIntro, DateSerial(Now.Year, 4, 25))              ' la tecleada
        ' The last invoice, 25 April, is after albarán 4's 21 April, so 25 April is used.
        Facturar(4, 0, FechaFra.FechaUltimaFactura)                                   ' la última si es posterior
        Assert.Equal(Now.Year & "-04-10|" & Now.Year & "-04-10|" & Now.Year & "-04-25|" & Now.Year & "-04-25",
                     CStr(BaseDePrueba.Sql("SELECT group_concat(substr(Fecha, 1, 10), '|') FROM (SELECT Fecha FROM Facturas ORDER BY Numero)")))
        ' El albarán facturado que pasa a una fecha posterior se la lleva a su factura, como a sus recibos.
        BaseDePrueba.Sql("UPDATE Albaranes SET Fecha = '" & Now.Year & "-04-28 00:00:00' WHERE Numero = 4")
        ' Invoicing again with the albarán's own date moves the invoice and its receipts to 28
        ' April.
        Facturar(4)
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos INNER JOIN Facturas ON Recibos.Fra_Id = Facturas.Fra_Id WHERE Facturas.Numero = 4 AND (Recibos.Fecha <> Facturas.Fecha OR Facturas.Fecha NOT LIKE '%-04-28%')"))
    End Sub

    <Fact>
    Public Sub IvaYRecargoPorTipoSegunElRegimenTambienAlRefacturar()
        Sembrar()
        ' Ramon pays recargo and Ana does not; both have lines at 21 % and 10 %.
        Albaran(1, DateSerial(Now.Year, 5, 1), 2, {2, 10}, {2, 10}, {3, 10})
        Albaran(2, DateSerial(Now.Year, 5, 1), 1, {2, 10}, {3, 10})
        Facturar(1)
        Facturar(2)
        ' 2 x (2,10 + 0,52) + (1,00 + 0,14); sin recargo 2,10 + 1,00
        Assert.Equal(6.38, Num("SELECT CuotaIVA FROM Facturas WHERE Numero = 1"))
        Assert.Equal(3.1, Num("SELECT CuotaIVA FROM Facturas WHERE Numero = 2"))
        ' Invoicing the same albarán again recomputes invoice 1: 30 + 6,38 = 36,38, and its single
        ' Contado receipt follows.
        Facturar(1)                                     ' como al guardar el albarán facturado
        Assert.Equal(36.38, Num("SELECT Importe FROM Facturas WHERE Numero = 1"))
        Assert.Equal(36.38, Num("SELECT Importe FROM Recibos WHERE Fra_Id = 1"))
        ' Una línea con un Iva_Id que no está en la lista no lleva Iva, ni al facturar ni al quitar.
        Albaran(3, DateSerial(Now.Year, 5, 2), 1, {2, 10}, {9, 10})
        Albaran(4, DateSerial(Now.Year, 5, 2), 1, {2, 100})
        Facturar(3)
        Assert.Equal(2.1, Num("SELECT CuotaIVA FROM Facturas WHERE Numero = 3"))
        ' Adding albarán 4 to invoice 3 and taking it out again must bring the amount back to 20 +
        ' 2,10 = 22,10.
        Facturar(4, 3)
        modSyroRex.QuitFacturarAlbaran(4, True)
        Assert.Equal(22.1, Num("SELECT Importe FROM Facturas WHERE Numero = 3"))
    End Sub

    <Fact>
    Public Sub RecibosPorFormaDePagoElUltimoSeLlevaElResto()
        Sembrar()
        ' 31 January with FP 2, three terms every 30 days, Exento so the invoice is 100.
        Albaran(1, DateSerial(Now.Year, 1, 31), 1, {1, 100})
        Facturar(1)
        ' 100 / 3 rounds to 33,33 for the first terms; the last takes the rest, 100 − 66,66 =
        ' 33,34.
        Assert.Equal("33.33 " & Now.Year & "-03-02|33.33 " & Now.Year & "-04-01|33.34 " & Now.Year & "-05-01",
                     CStr(BaseDePrueba.Sql("SELECT group_concat(Importe || ' ' || substr(Vto, 1, 10), '|') FROM (SELECT * FROM Recibos ORDER BY NPlazo)")))
        ' The invoice's own FP is changed, so invoicing again uses FP 3 rather than the client's
        ' FP 2.
        BaseDePrueba.Sql("UPDATE Facturas SET FP_Id = 3")
        Facturar(1)
        ' Two monthly terms of 50: as asserted, the first falls on 28 February and the next keeps
        ' that day, 28 March.
        Assert.Equal("50.0 " & Now.Year & "-02-28|50.0 " & Now.Year & "-03-28",
                     CStr(BaseDePrueba.Sql("SELECT group_concat(Importe || ' ' || substr(Vto, 1, 10), '|') FROM (SELECT * FROM Recibos ORDER BY NPlazo)")))
    End Sub

    <Fact>
    Public Sub QuitarElUltimoAlbaranRehaceLosRecibosConLosDatosDeLaFactura()
        Sembrar()
        ' Ramon, recargo, Contado: one receipt.
        Albaran(1, DateSerial(Now.Year, 6, 1), 2, {2, 100})
        Facturar(1)
        ' Taking out the only albarán leaves the invoice empty; its receipt is rebuilt from the
        ' invoice's number, client and date with amount 0.
        modSyroRex.QuitFacturarAlbaran(1, True)
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Numero = 'FRA 0001' AND Cl_Id = 2 AND Vto = '" & Now.Year & "-06-01 00:00:00' AND Importe = 0"))
        ' No detail row stays linked to an invoice, nor any albarán heading line.
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Fra_Id IS NOT NULL OR Concepto LIKE 'Albaran%'"))
    End Sub

    <Fact>
    Public Sub LoQueDejaCadaEliminar()
        Sembrar()
        Albaran(1, DateSerial(Now.Year, 7, 1), 1, {1, 10})
        Albaran(2, DateSerial(Now.Year, 7, 1), 1, {1, 20})
        Albaran(3, DateSerial(Now.Year, 7, 2), 1, {1, 40})
        Albaran(4, DateSerial(Now.Year, 7, 3), 1, {1, 80})
        ' All lines are Exento; invoice 1 holds 10 + 20, and client 1's FP 2 gives three receipts
        ' per invoice.
        Facturar(1) : Facturar(2, 1)                    ' factura 1: albaranes 1 y 2
        Facturar(3)                                     ' factura 2
        Facturar(4)                                     ' factura 3
        modSyroRex.EliminarAlbaran(2, 0)                ' sale de la factura 1 y se borra
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Albaranes WHERE Numero = 2"))
        ' Only albarán 1's 10 remains in invoice 1's receipts.
        Assert.Equal(10.0, Num("SELECT sum(Importe) FROM Recibos WHERE Numero = 'FRA 0001'"))
        modSyroRex.EliminarFactura(2, 0, True)          ' el albarán 3 queda sin facturar
        ' Deleting invoice 2 frees albarán 3: FraNum back to 0 and its detail lines without
        ' Fra_Id.
        Assert.Equal(0.0, Num("SELECT FraNum FROM Albaranes WHERE Numero = 3"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles WHERE Alb_Id = (SELECT Alb_Id FROM Albaranes WHERE Numero = 3) AND Fra_Id IS NULL"))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Numero = 'FRA 0002'"))
        modSyroRex.EliminarFacturaAlbaranes(3, 0, False) ' se lleva el albarán 4, deja sus recibos
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Albaranes WHERE Numero = 4"))
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Facturas WHERE Numero = 3"))
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Numero = 'FRA 0003'"))
        ' What is left are the detail rows of invoice 1 and of the freed albarán 3.
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Detalles"))
    End Sub

End Class
