Imports System.Reflection

''' <summary>
''' Las seis fichas y el listado de búsqueda, sobre una base nueva, movidos por sus botones, cajas y
''' teclas; las filas se leen después de la base.
''' </summary>
Public Class FichasTests

    Private Const Oculto As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance


    ''' <summary>Pulsa el botón que abre el listado y, ya abierto, acepta en él la fila dada.</summary>
    Private Shared Sub Elegir(ByVal boton As Button, ByVal fila As Integer)
        ' The timer is started before the click because a Tick only runs while a message loop is
        ' pumping, such as the loop of a listing shown during the click. The 50 ms interval polls
        ' the open forms until a frmFraListados is among them.
        Dim reloj As New Timer() With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is frmFraListados Then
                                           ' Stopping first keeps later ticks from acting on the
                                           ' same listing, or on one opened afterwards, while
                                           ' Aceptar is being processed.
                                           reloj.Stop()
                                           Dim l As frmFraListados = CType(f, frmFraListados)
                                           ' The row index counts from 0 in the grid's current
                                           ' order, so fila 1 is the second row. The cell is taken
                                           ' in the Nombre column.
                                           l.dgvListados.CurrentCell = l.dgvListados("Nombre", fila)
                                           Pulsar(l.mnuFichaAceptar)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        boton.PerformClick()
    End Sub

    ''' <summary>Contesta, una tras otra, las cajas de mensaje que se abran.</summary>
    Private Shared Function Contestar(ByVal ParamArray respuestas() As DialogResult) As Timer
        ' Answers are handed out in the order given, one per box. A call with no answers makes the
        ' first box found throw on Dequeue.
        Dim cola As New Queue(Of DialogResult)(respuestas)
        ' Holds the last box answered. That box may still be visible on the next tick, before its
        ' loop sees the DialogResult, and without this check it would take the next answer too.
        Dim contestada As Form = Nothing
        Dim reloj As New Timer() With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       ' Boxes are recognised by a type name containing
                                       ' MessageBox, and only visible ones count.
                                       If f.GetType().Name.Contains("MessageBox") AndAlso f.Visible AndAlso f IsNot contestada Then
                                           contestada = f
                                           ' Setting DialogResult on a modally shown form closes
                                           ' it and returns that result to whoever opened the box.
                                           f.DialogResult = cola.Dequeue()
                                           If cola.Count = 0 Then reloj.Stop()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Return reloj
    End Function

    <Fact>
    Public Sub EmpresaGuardaLaFichaYElTituloLaSigue()
        BaseDePrueba.Nueva()
        Dim f As New frmFraFichaEmpresa()
        f.Show()
        ' Nueva leaves a company row named Empresa Ejemplo, which the record shows on opening.
        Assert.Equal("Empresa Ejemplo", f.txtNombre.Text)
        f.txtNombre.Text = "Talleres Prueba"
        ' Text is set directly and then a key is sent to the box, as typing would produce, before
        ' Guardar is pressed.
        Tecla(f.txtNombre, Keys.T, "T"c)
        Pulsar(f.mnuFichaGuardar)
        f.Close()
        Assert.Equal("Talleres Prueba", BaseDePrueba.Sql("SELECT Nombre FROM Empresa"))
        ' The title is checked after AbrirBaseDatos runs again. It must end with the saved name,
        ' so it follows the row rather than the text box.
        modSyroRex.AbrirBaseDatos()
        Assert.EndsWith("Talleres Prueba", Global.WindowsApplication1.My.MyProject.Forms.MDIFra.Text)
    End Sub

    <Fact>
    Public Sub EmpresaQueNoSePuedeGuardarNoSaleNiSeCierra()
        BaseDePrueba.Nueva()
        Dim f As New frmFraFichaEmpresa()
        f.Show()
        f.txtNombre.Text = ""
        Tecla(f.txtNombre, Keys.Back, ChrW(8))
        Contestar(DialogResult.Yes, DialogResult.OK)   ' guardar: sí; falta el nombre
        ' With the name blank, answering Yes to saving and OK to the notice leaves the record open
        ' on Salir.
        Pulsar(f.mnuFichaSalir)
        Assert.False(f.IsDisposed)
        ' Close goes through the same two questions and is also refused. The blank name is still
        ' in the box afterwards.
        Contestar(DialogResult.Yes, DialogResult.OK)
        f.Close()
        Assert.False(f.IsDisposed)
        Assert.Equal("", f.txtNombre.Text)
        ' Answering No to saving lets Close proceed. The table keeps the seeded name because
        ' nothing was written.
        Contestar(DialogResult.No)
        f.Close()
        Assert.Equal("Empresa Ejemplo", BaseDePrueba.Sql("SELECT Nombre FROM Empresa"))
    End Sub

    <Fact>
    Public Sub ClientesNuevosSinFilasRepetidasYEnterEditaLaFilaDeSuFicha()
        BaseDePrueba.Nueva()
        modSyroRex.regRIvadef.RIva_Id = 1              ' como lo deja MDIFra al arrancar
        Dim f As New frmFraFichaClientes()
        f.Show()
        For i As Integer = 1 To 3
            Pulsar(f.mnuFichaNuevo)
            f.txtCodigo.Text = "cli." & i
            Tecla(f.txtCodigo, Keys.Enter, ChrW(13))
            f.txtNIF.Text = "B2600000" & i
            f.txtNombre.Text = "Cliente " & i
            Pulsar(f.mnuFichaGuardar)
        Next
        ' SQLite returns count(*) as a 64-bit value, hence 3L. Three rows in both the table and
        ' the grid mean each save added exactly one row, with no repeats.
        Assert.Equal(3L, BaseDePrueba.Sql("SELECT count(*) FROM Clientes"))
        Assert.Equal(3, f.dgvList.RowCount)
        Assert.Equal("CLI000003", f.txtCodigo.Text)

        ' Tab 0 holds the grid and tab 1 the record.
        f.TabControl1.SelectedIndex = 0
        ' Column 1 of row 1 is the second client. Enter on the grid loads that client, CLI000002,
        ' into the record for editing.
        f.dgvList.CurrentCell = f.dgvList(1, 1)
        Tecla(f.dgvList, Keys.Enter)
        Assert.Equal("CLI000002", f.txtCodigo.Text)
        f.txtDireccion.Text = "C/ Vino 2"
        Tecla(f.txtDireccion, Keys.C, "C"c)
        Pulsar(f.mnuFichaGuardar)
        ' Exactly one code carries the new address, so the save updated the existing row instead
        ' of inserting another.
        Assert.Equal("CLI000002", BaseDePrueba.Sql("SELECT group_concat(Codigo) FROM Clientes WHERE Direccion = 'C/ Vino 2'"))
        Pulsar(f.mnuFichaNuevo)                        ' y vuelta al listado sin guardar
        ' Going from the grid back to the record reloads the current row, which must show the
        ' address just saved.
        f.TabControl1.SelectedIndex = 0
        f.TabControl1.SelectedIndex = 1
        Assert.Equal("C/ Vino 2", f.txtDireccion.Text)

        f.TabControl1.SelectedIndex = 0
        ' With three rows, Último lands on row 2 and Anterior then on row 1.
        Pulsar(f.mnuFichaUltimo)
        Assert.Equal(2, f.dgvList.CurrentCellAddress.Y)
        Pulsar(f.mnuFichaAnterior)
        Assert.Equal(1, f.dgvList.CurrentCellAddress.Y)
        Tecla(f.dgvList, Keys.Space)                   ' buscador en la columna actual (Codigo)
        ' Of CLI000001 to CLI000003, only the last contains a 3, so the filter leaves one row.
        f.txtFind.Text = "3"
        Tecla(f.txtFind, Keys.Enter, ChrW(13))
        Assert.Equal(1, f.dgvList.RowCount)
    End Sub

    <Fact>
    Public Sub ProductoCambiaSoloDeFamiliaOSoloDeIvaDesdeSusListados()
        BaseDePrueba.Nueva()
        ' Nueva already seeds family TEXT and a tax row with id 1, so these inserts get id 2.
        BaseDePrueba.Sql("INSERT INTO Familias (Nombre, Nemo) VALUES ('BEBI', 'BE')")
        BaseDePrueba.Sql("INSERT INTO Iva (Nombre, Iva, Rec) VALUES ('General', 21, 5.2)")
        Dim f As New frmFraFichaProductos()
        f.Show()
        Pulsar(f.mnuFichaNuevo)
        f.txtCodigo.Text = "beb.1"
        Tecla(f.txtCodigo, Keys.Enter, ChrW(13))
        f.txtNombre.Text = "Agua"
        Elegir(f.btnListFamilias, 1)
        Elegir(f.btnListIva, 1)
        Pulsar(f.mnuFichaGuardar)
        Assert.Equal("2|2", BaseDePrueba.Sql("SELECT Fam_Id || '|' || Iva_Id FROM Productos WHERE Codigo = 'BEB000001'"))
        ' The seeded TEXTO product plus the new one give two rows. After saving, the current row
        ' is the new product.
        Assert.Equal(2, f.dgvList.RowCount)
        Assert.Equal("BEB000001", f.dgvList("Codigo", f.dgvList.CurrentCellAddress.Y).Value)

        ' Family and tax are changed and saved one at a time. Each change on its own reaches the
        ' table, ending at 1|1.
        Elegir(f.btnListFamilias, 0)
        Pulsar(f.mnuFichaGuardar)
        Elegir(f.btnListIva, 0)
        Pulsar(f.mnuFichaGuardar)
        Assert.Equal("1|1", BaseDePrueba.Sql("SELECT Fam_Id || '|' || Iva_Id FROM Productos WHERE Codigo = 'BEB000001'"))
        Pulsar(f.mnuFichaNuevo)                        ' y vuelta al listado sin guardar
        f.TabControl1.SelectedIndex = 0
        f.TabControl1.SelectedIndex = 1
        Assert.Equal("BEB000001", f.txtCodigo.Text)

        ' A filter matching nothing leaves an empty grid. The next product is created and saved
        ' from that state.
        f.TabControl1.SelectedIndex = 0                ' listado filtrado sin filas
        Tecla(f.dgvList, Keys.Space)
        f.txtFind.Text = "zz"
        Tecla(f.txtFind, Keys.Enter, ChrW(13))
        Assert.Equal(0, f.dgvList.RowCount)
        Pulsar(f.mnuFichaNuevo)
        f.txtCodigo.Text = "beb.2"
        Tecla(f.txtCodigo, Keys.Enter, ChrW(13))
        f.txtNombre.Text = "Vino"
        Elegir(f.btnListFamilias, 1)
        Elegir(f.btnListIva, 1)
        ' One notice is expected while saving from the empty grid and is answered OK. The timer is
        ' stopped afterwards so it cannot answer a later box.
        Dim aviso As Timer = Contestar(DialogResult.OK)
        Pulsar(f.mnuFichaGuardar)
        aviso.Stop()
        ' The product is stored once despite the notice.
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Productos WHERE Codigo = 'BEB000002'"))
    End Sub

    <Fact>
    Public Sub FormaDePagoNuevaSoloTomaDoMYSeEditaEnSuFila()
        BaseDePrueba.Nueva()
        Dim f As New frmFraFichaFP()
        f.Show()
        Pulsar(f.mnuFichaNuevo)
        f.txtNombre.Text = "Giro 30-60"
        f.txtPlazos.Text = "2"
        f.txtPDias.Text = "30"
        f.txtMDias.Text = "30"
        ' Typing x leaves M in the box and d gives D. The test checks only these two keys.
        Tecla(f.txtDM, Keys.X, "x"c)
        Assert.Equal("M", f.txtDM.Text)
        Tecla(f.txtDM, Keys.D, "d"c)
        Assert.Equal("D", f.txtDM.Text)
        Pulsar(f.mnuFichaGuardar)
        f.txtPlazos.Text = "3"
        Tecla(f.txtPlazos, Keys.D3, "3"c)
        Pulsar(f.mnuFichaGuardar)
        Assert.Equal("Contado 1 0 0 D,Giro 30-60 3 30 30 D", BaseDePrueba.Sql("SELECT group_concat(Nombre || ' ' || Plazos || ' ' || PDias || ' ' || MDias || ' ' || DM) FROM FP"))
        Assert.Equal(2, f.dgvList.RowCount)
        Pulsar(f.mnuFichaNuevo)                        ' y vuelta al listado sin guardar
        f.TabControl1.SelectedIndex = 0
        f.TabControl1.SelectedIndex = 1
        Assert.Equal("Giro 30-60 3", f.txtNombre.Text & " " & f.txtPlazos.Text)
    End Sub

    <Fact>
    Public Sub TipoDeIvaConRecargoYSuprEnElRecargoCuentaComoCambio()
        BaseDePrueba.Nueva()
        Dim f As New frmFraFichaIVA()
        f.Show()
        Pulsar(f.mnuFichaNuevo)
        f.txtNombre.Text = "General"
        f.txtIva.Text = "21"
        f.txtRec.Text = "5.2"
        ' One keystroke on the name, after all three boxes are filled, precedes the first save.
        Tecla(f.txtNombre, Keys.G, "G"c)
        Pulsar(f.mnuFichaGuardar)
        f.txtRec.Text = ".2"                            ' el 5 borrado con Supr
        Tecla(f.txtRec, Keys.Delete)
        Pulsar(f.mnuFichaGuardar)
        ' Iva and Rec come back as reals, so SQLite prints 21 as 21.0.
        Assert.Equal("Exento 0.0 0.0,General 21.0 0.2", BaseDePrueba.Sql("SELECT group_concat(Nombre || ' ' || Iva || ' ' || Rec) FROM Iva"))
        Assert.Equal(2, f.dgvList.RowCount)
        Pulsar(f.mnuFichaNuevo)                        ' y vuelta al listado sin guardar
        f.TabControl1.SelectedIndex = 0
        f.TabControl1.SelectedIndex = 1
        Assert.Equal("General", f.txtNombre.Text)
    End Sub

    <Fact>
    Public Sub FamiliaNuevaLlevaSuNemoYLaFichaMuestraTEXT()
        BaseDePrueba.Nueva()
        Assert.Equal("TE", BaseDePrueba.Sql("SELECT Nemo FROM Familias WHERE Nombre = 'TEXT'"))
        Dim f As New frmFraFichaFam()
        f.Show()
        ' Tab 1 shows the record of the current row, the seeded TEXT family.
        f.TabControl1.SelectedIndex = 1
        Assert.Equal("TEXT", f.txtNombre.Text)
        Pulsar(f.mnuFichaNuevo)
        f.txtNombre.Text = "BEBI"
        Tecla(f.txtNombre, Keys.B, "B"c)
        Pulsar(f.mnuFichaGuardar)
        ' Without Nuevo, the second name replaces BEBI in the same row, so the table ends with
        ' TEXT and HERR and the grid has two rows.
        f.txtNombre.Text = "HERR"
        Tecla(f.txtNombre, Keys.H, "H"c)
        Pulsar(f.mnuFichaGuardar)
        ' In every case shown, Nemo is the first two letters of the name: TEXT gives TE and HERR
        ' gives HE.
        Assert.Equal("TEXT TE,HERR HE", BaseDePrueba.Sql("SELECT group_concat(Nombre || ' ' || Nemo) FROM Familias"))
        Assert.Equal(2, f.dgvList.RowCount)
    End Sub

    <Fact>
    Public Sub ListadoFiltraSeMueveYAceptarLlenaElRegistro()
        BaseDePrueba.Nueva()
        BaseDePrueba.Sql("INSERT INTO Clientes (Codigo, Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, RIva_Id) VALUES ('CLI000001', 'Uno', 'C/ 1', '26001', 'HARO', 'LA RIOJA', 'B1', 1)")
        BaseDePrueba.Sql("INSERT INTO Clientes (Codigo, Nombre, Direccion, CodPostal, Poblacion, Provincia, NIF, RIva_Id) VALUES ('CLI000002', 'Dos', 'C/ 2', '26002', 'NAJERA', 'LA RIOJA', 'B2', 2)")
        ' Listado picks which table the form lists and must be set before Show.
        Dim f As New frmFraListados() With {.Listado = "Clientes"}
        f.Show()
        Pulsar(f.mnuFichaUltimo)
        Assert.Equal(1, f.dgvListados.CurrentCellAddress.Y)
        Pulsar(f.mnuFichaInicio)
        Assert.Equal(0, f.dgvListados.CurrentCellAddress.Y)
        ' A right-button click on the Poblacion header, passed with row -1 for the header row,
        ' chooses that column for the search. The typed naj then matches the NAJERA row.
        GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Oculto).Invoke(f.dgvListados, New Object() {
            New DataGridViewCellMouseEventArgs(f.dgvListados.Columns("Poblacion").Index, -1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))})
        f.txtFind.Text = "naj"
        Tecla(f.txtFind, Keys.Enter, ChrW(13))
        Assert.Equal(1, f.dgvListados.RowCount)
        Pulsar(f.mnuFichaAceptar)
        ' Aceptar sets SelectItem and copies the accepted row into regCli, including RIva_Id 2 of
        ' the second client.
        Assert.True(modSyroRex.SelectItem)
        Assert.Equal("CLI000002 Dos C/ 2 2", modSyroRex.regCli.Codigo & " " & modSyroRex.regCli.Nombre & " " & modSyroRex.regCli.Direccion & " " & modSyroRex.regCli.RIva_Id)

        BaseDePrueba.Sql("INSERT INTO Productos (Codigo, Nombre, Unidades, Precio, Dto, Fam_Id) VALUES ('ZZZ000001', 'TORNILLO', 1, 2, 0, 1)")
        Dim p As New frmFraListados() With {.Listado = "Productos"}
        p.Show()
        Pulsar(p.mnuFichaSiguiente)                 ' la columna 1, Nemo, está oculta
        ' Row 1 is the ZZZ000001 product. The current cell lands on ProdNombre, not on the hidden
        ' column.
        Assert.Equal("ProdNombre 1", p.dgvListados.CurrentCell.OwningColumn.Name & " " & p.dgvListados.CurrentCell.RowIndex)
        Pulsar(p.mnuFichaAnterior)
        ' Enter on the form accepts row 0, the seeded TEXTO product with family TEXT, fills
        ' regProd and disposes the listing.
        Tecla(p, Keys.Enter)
        Assert.Equal("TXT000000 TE TEXT", modSyroRex.regProd.Codigo & " " & modSyroRex.regProd.FNemo & " " & modSyroRex.regProd.FNombre)
        Assert.True(p.IsDisposed)

        Dim e As New frmFraListados() With {.Listado = "EstRec"}
        e.Show()
        ' Escape closes the listing and disposes it.
        Tecla(e, Keys.Escape)
        Assert.True(e.IsDisposed)
    End Sub

End Class
