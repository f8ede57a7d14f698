Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Formas = WindowsApplication1.My.MyProject

''' <summary>
''' Recibos, Informes y Emisión de albaranes y de facturas, abiertos desde los menús de MDIFra
''' sobre una base con clientes, productos y albaranes; las facturas y sus recibos los hace
''' FacturarAlbaran. Los albaranes 1 a 4 dan las facturas 1 a 4, el 6 (31/12) la 5; el 5 queda
''' sin facturar.
''' </summary>
Public Class RecibosTests

    ''' <summary>
    ''' The current year, so the inserted dates fall within the forms' default one-year range.
    ''' </summary>
    Private Shared ReadOnly Año As String = Now.Year.ToString()

    Private Shared Sub Datos()
        BaseDePrueba.Nueva()
        Dim a As String = Año
        ' A separate connection to the same file loads the fixtures before AbrirBaseDatos opens
        ' the program's own connection.
        Using c As New SqliteConnection("Data Source=" & modSyroRex.strArchivo & ";Version=3")
            c.Open()
            Using cmd As New SqliteCommand(
                "INSERT INTO Iva VALUES (2, 'General', 21, 5.2);" &
                "INSERT INTO FP VALUES (2, '3 Plazos', 3, 30, 30, 'D');" &
                "INSERT INTO Familias VALUES (2, 'MADE', 'MA'); INSERT INTO Familias VALUES (3, 'META', 'ME');" &
                "INSERT INTO Productos VALUES (2, 'MAD000001', 'Tablero', 1, 10, 0, 2, 2), (3, 'MAD000002', 'Listón', 1, 5, 0, 2, 2), (4, 'MET000001', 'Tornillo', 1, 1, 0, 2, 3);" &
                "INSERT INTO Clientes VALUES (1, 'CLI000001', 'ALFA SL', 'Calle Uno', '28001', 'Madrid', 'Madrid', 'B1', '', '', '', '', 2, 1, 'A', '', '', '', '', '', 0)," &
                " (2, 'CLI000002', 'BETA SA', 'Calle Dos', '08001', 'Barcelona', 'Barcelona', 'A2', '', '', '', '', 1, 1, 'B', '', '', '', '', '', 0);" &
                "INSERT INTO Albaranes (Alb_Id, Numero, Fecha, Cl_Id, Base, IVA, CuotaIVA, Importe, FP_Id, RIva_Id, FraNum) VALUES " &
                " (1, 1, '" & a & "-02-10 00:00:00', 1, 25, 0, 5.25, 30.25, 2, 1, 0), (2, 2, '" & a & "-03-15 00:00:00', 2, 10, 0, 2.1, 12.1, 1, 1, 0)," &
                " (3, 3, '" & a & "-05-20 00:00:00', 1, 4, 0, 0.84, 4.84, 2, 1, 0), (4, 4, '" & a & "-09-10 00:00:00', 2, 20, 0, 4.2, 24.2, 1, 1, 0)," &
                " (5, 5, '" & a & "-10-01 00:00:00', 1, 5, 0, 1.05, 6.05, 2, 1, 0), (6, 6, '" & a & "-12-31 00:00:00', 2, 1, 0, 0.21, 1.21, 1, 1, 0);" &
                "INSERT INTO Detalles (Alb_Id, LineaAlb, Doc, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id) VALUES " &
                " (1, 1, 'T', 1, 1, 'Obra', NULL, NULL, NULL, NULL, 1), (1, 2, 'A', 2, 2, 'Tablero', 2, 10, 0, 20, 2), (1, 3, 'A', 2, 3, 'Listón', 1, 5, 0, 5, 2)," &
                " (2, 1, 'A', 2, 2, 'Tablero', 1, 10, 0, 10, 2), (3, 1, 'A', 3, 4, 'Tornillo', 4, 1, 0, 4, 2), (4, 1, 'A', 2, 2, 'Tablero', 2, 10, 0, 20, 2)," &
                " (5, 1, 'A', 2, 3, 'Listón', 1, 5, 0, 5, 2), (6, 1, 'A', 3, 4, 'Tornillo', 1, 1, 0, 1, 2);", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        modSyroRex.AbrirBaseDatos()
        ' Each pair is albarán then invoice number: 1 to 4 keep their numbers and 6 becomes
        ' invoice 5. Albaranes 1 and 3 use the three-plazo row and give three receipts each, and
        ' the others give one, so there are nine receipts in all.
        For Each par As Long() In {New Long() {1, 1}, New Long() {2, 2}, New Long() {3, 3}, New Long() {4, 4}, New Long() {6, 5}}
            modSyroRex.FacturarAlbaran(par(0), par(1), FechaFra.FechaAlbaran, Now.Date, False, False, True, False)
        Next
        BaseDePrueba.Principal()
    End Sub

    ''' <summary>La ventana principal visible, como al arrancar: Config.dat nombra la base y la caja Acerca de se cierra.</summary>

    ''' <summary>Abre la búsqueda con abrir y, ya abierta, hace doble clic en su fila fila.</summary>
    Private Shared Sub Elegir(ByVal fila As Integer, ByVal abrir As Action)
        ' The tick waits for a visible modal form whose grid already has more than fila rows. It
        ' then double-clicks the first visible cell of that row through the grid's protected
        ' handler.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    Dim g() As Control = f.Controls.Find("dgvListados", True)
                    ' Listings name their grid dgvListados, and the record forms name theirs
                    ' dgvList. Both are looked for.
                    If g.Length = 0 Then g = f.Controls.Find("dgvList", True)
                    If f.Modal AndAlso f.Visible AndAlso g.Length > 0 AndAlso CType(g(0), DataGridView).RowCount > fila Then
                        t.Stop()
                        Dim dgv As DataGridView = CType(g(0), DataGridView)
                        dgv.CurrentCell = dgv.Rows(fila).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
                        Evento(dgv, "OnCellDoubleClick", New DataGridViewCellEventArgs(dgv.CurrentCell.ColumnIndex, fila))
                        Return
                    End If
                Next
            End Sub
        t.Start()
        abrir()
        ' The timer is stopped once abrir returns, in case no form matched, so it cannot act on a
        ' later form.
        t.Stop()
    End Sub

    Private Shared Sub Evento(ByVal control As Control, ByVal metodo As String, ByVal e As EventArgs)
        ' The handler is looked up by name among non-public instance methods, with the parameter
        ' type taken from e.
        control.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    ''' <summary>Escribe en la caja y pulsa Intro.</summary>
    Private Shared Sub Teclear(ByVal caja As TextBox, ByVal texto As String)
        caja.Text = texto
        ' Only the KeyPress of Enter is raised, after the text is already in the box.
        Evento(caja, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    Private Shared Sub Cabecera(ByVal dgv As DataGridView, ByVal columna As String, ByVal boton As MouseButtons)
        ' Row index -1 marks the click as one on the column header.
        Evento(dgv, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(dgv.Columns(columna).Index, -1, 0, 0, New MouseEventArgs(boton, 1, 0, 0, 0)))
    End Sub

    ''' <summary>La barra espaciadora en la casilla, como el usuario: la fila queda en edición mientras sea la actual.</summary>
    Private Shared Sub Marcar(ByVal dgv As DataGridView, ByVal columna As String, ByVal fila As Integer)
        ' The space goes to the current cell, so the cell is made current first. The change is
        ' stored only when the row is saved later, as on Mostrar or Close.
        dgv.CurrentCell = dgv(columna, fila)
        Evento(dgv, "OnKeyDown", New KeyEventArgs(Keys.Space))
        Evento(dgv, "OnKeyUp", New KeyEventArgs(Keys.Space))
    End Sub

    ''' <summary>Hace accion y dice si mostró un MsgBox, que cierra como Aceptar.</summary>
    Private Shared Function Avisa(ByVal accion As Action) As Boolean
        Dim visto As Boolean = False
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    ' Every visible message box seen during the action is closed as OK. The result
                    ' only tells whether one appeared.
                    If f.GetType().Name.Contains("MessageBox") AndAlso f.Visible Then
                        visto = True
                        f.DialogResult = DialogResult.OK
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
        accion()
        t.Stop()
        Return visto
    End Function

    Private Shared Function Columna(ByVal dgv As DataGridView, ByVal nombre As String) As String
        ' Values are joined in the grid's current row order. An empty cell gives an empty item,
        ' and a check cell gives True or False.
        Return String.Join(",", dgv.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(nombre).Value)))
    End Function

    ''' <summary>La columna de las filas de la consulta que recibe la ventana de impresión, leídas por la conexión del programa.</summary>
    Private Shared Function Impreso(ByVal nombre As String) As String
        Dim valores As New List(Of String)
        ' The query is whatever the print window received as QryDs. It runs on the program's
        ' connection, which is opened and closed around the read.
        Dim cmd As Common.DbCommand = modSyroRex.ConexionConBD.CreateCommand()
        cmd.CommandText = Formas.Forms.frmFraImpresos.QryDs
        modSyroRex.ConexionConBD.Open()
        Using r As IDataReader = cmd.ExecuteReader()
            While r.Read()
                valores.Add(r(nombre).ToString())
            End While
        End Using
        modSyroRex.ConexionConBD.Close()
        Return String.Join(",", valores)
    End Function

    Private Shared Function Recibos() As frmFraRecibos
        ' The menu opens the default recibos form, and Mostrar fills its grid before any checks.
        Formas.Forms.MDIFra.mnuFactRecibos.PerformClick()
        Dim f As frmFraRecibos = Formas.Forms.frmFraRecibos
        f.btnMostrar.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub RecibosMuestraPorVencimientoConSuTotalYFiltra()
        Datos()
        Dim f As frmFraRecibos = Recibos()
        ' Ordered by due date, receipt 4, the only one of invoice 2, falls between the first and
        ' second plazos of invoice 1. The five invoices total 30.25 + 12.10 + 4.84 + 24.20 + 1.21
        ' = 72.60.
        Assert.Equal("1,4,2,3,5,6,7,8,9", Columna(f.dgvRecibos, "Rec_Id"))
        Assert.Equal("72,60", f.lblImporte.Text)

        ' El año por defecto, 01/01 a 31/12, abarca el recibo del 31/12.
        f.chkFechaEmision.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal(9, f.dgvRecibos.RowCount)
        f.chkFechaEmision.Checked = False

        ' Row 2 of the invoice listing is invoice 3. Its three plazos are receipts 5, 6 and 7, and
        ' they add up to 4.84.
        Elegir(2, Sub() f.btnListFacturas.PerformClick())
        f.chkFactura.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("5,6,7", Columna(f.dgvRecibos, "Rec_Id"))
        Assert.Equal("4,84", f.lblImporte.Text)
        f.chkFactura.Checked = False

        Elegir(1, Sub() f.btnListClientes.PerformClick())
        f.chkCliente.Checked = True
        ' Four digits are completed with the current year. The end date ends in the last two
        ' digits of the year.
        Teclear(f.txtFechaIni, "0103")
        Teclear(f.txtFechaFin, "3105" & Año.Substring(2))
        f.chkFechaVto.Checked = True
        f.btnMostrar.PerformClick()
        ' Row 1 of the client listing is BETA SA. Its only receipt due inside the range is 4.
        Assert.Equal("4", Columna(f.dgvRecibos, "Rec_Id"))
        f.chkCliente.Checked = False
        f.btnMostrar.PerformClick()
        ' Without the client filter, invoice 1's three plazos join receipt 4: 30.25 + 12.10 =
        ' 42.35.
        Assert.Equal("1,4,2,3", Columna(f.dgvRecibos, "Rec_Id"))
        Assert.Equal("42,35", f.lblImporte.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub RecibosGuardaMarcasYSellosYEliminaElActual()
        Datos()
        Dim f As frmFraRecibos = Recibos()
        ' In due-date order, row 0 is receipt 1 and row 2 is receipt 2. The next Mostrar stores
        ' both marks.
        Marcar(f.dgvRecibos, "Sel", 0)
        Marcar(f.dgvRecibos, "Impr", 2)
        f.chkSelec.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("1", Columna(f.dgvRecibos, "Rec_Id"))
        f.chkSelec.Checked = False
        f.chkImpresos.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("2", Columna(f.dgvRecibos, "Rec_Id"))
        f.chkImpresos.Checked = False
        f.btnMostrar.PerformClick()

        ' Cabecera: izquierda marca todas, derecha las desmarca.
        Cabecera(f.dgvRecibos, "Impr", MouseButtons.Left)
        ' The header click writes to the table straight away, for all nine rows shown.
        Assert.Equal(9L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Impr = 1"))
        Cabecera(f.dgvRecibos, "Impr", MouseButtons.Right)
        Assert.Equal(0L, BaseDePrueba.Sql("SELECT count(*) FROM Recibos WHERE Impr = 1"))

        ' Sello de vencimiento y estado en la fila 4 (recibo 3), y la marca de la fila actual, al cerrar.
        f.chkInsFechaVto.Checked = True
        Teclear(f.txtInsFechaVto, "0112" & Año.Substring(2))
        ' A mouse-up on the Vto cell of row 3 stamps the typed date on receipt 3. The same on
        ' ERNombre stamps the state chosen from row 1 of the listing, which the table shows as
        ' ER_Id 2.
        Evento(f.dgvRecibos, "OnCellMouseUp", New DataGridViewCellMouseEventArgs(f.dgvRecibos.Columns("Vto").Index, 3, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        f.chkInsEstado.Checked = True
        Elegir(1, Sub() f.btnListInsEstado.PerformClick())
        Evento(f.dgvRecibos, "OnCellMouseUp", New DataGridViewCellMouseEventArgs(f.dgvRecibos.Columns("ERNombre").Index, 3, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        ' Row 8 is receipt 9. Its mark is still in edit when the form closes and is stored by the
        ' close.
        Marcar(f.dgvRecibos, "Sel", 8)
        f.Close()
        Assert.Equal(Año & "-12-01 00:00:00|2", BaseDePrueba.Sql("SELECT Vto || '|' || ER_Id FROM Recibos WHERE Rec_Id = 3"))
        Assert.Equal("1,9", BaseDePrueba.Sql("SELECT group_concat(Rec_Id) FROM Recibos WHERE Sel = 1"))

        ' Reabierta, las marcas siguen; Eliminar Recibo borra el de la fila actual.
        f = Recibos()
        ' With receipt 3 now due later, the order is 1,4,2,5,6,7,8,3,9, so the marked receipts 1
        ' and 9 are rows 0 and 8.
        Assert.Equal("True,False,False,False,False,False,False,False,True", Columna(f.dgvRecibos, "Sel"))
        f.dgvRecibos.CurrentCell = f.dgvRecibos("Numero", 1)
        ' Row 1 is receipt 4, which is deleted from the table and from the grid.
        f.mnuEliminarRecibo.PerformClick()
        Assert.Equal("1,2,3,5,6,7,8,9", BaseDePrueba.Sql("SELECT group_concat(Rec_Id) FROM Recibos"))
        Assert.Equal("1,2,5,6,7,8,3,9", Columna(f.dgvRecibos, "Rec_Id"))
        f.Close()
    End Sub

    <Fact>
    Public Sub RecibosImprimirSelPasaLaConsultaDeLasMarcadasDelFiltro()
        Datos()
        Dim f As frmFraRecibos = Recibos()
        ' Rows 1, 8 and 0 are receipts 4, 9 and 1.
        Marcar(f.dgvRecibos, "Sel", 1)
        Marcar(f.dgvRecibos, "Sel", 8)
        Marcar(f.dgvRecibos, "Sel", 0)
        Elegir(1, Sub() f.btnListClientes.PerformClick())
        f.chkCliente.Checked = True
        f.btnMostrar.PerformClick()
        f.mnuImpSel.PerformClick()
        ' BETA SA's receipts are 4, 8 and 9. Only the marked ones inside the filter, 4 and 9,
        ' reach the print query, and receipt 1 is left out by the client filter.
        Assert.Equal("4,9", Impreso("Rec_Id"))
        Formas.Forms.frmFraImpresos.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub InformesSigueCadaFiltroConSuTotalNeto()
        Datos()
        Formas.Forms.MDIFra.mnuInfInformes.PerformClick()
        Dim f As frmFraInformes = Formas.Forms.frmFraInformes
        f.btnMostrar.PerformClick()
        ' Only the lines of billed albaranes appear, without the text-family line. They total 20 +
        ' 5 + 10 + 4 + 20 + 1 = 60.
        Assert.Equal("Tablero,Listón,Tablero,Tornillo,Tablero,Tornillo", Columna(f.dgvInformes, "Concepto"))
        Assert.Equal("60,00", f.lblImporte.Text)

        f.chkFamNotText.Checked = False
        f.btnMostrar.PerformClick()
        ' Including the text family gives twelve rows instead of six.
        Assert.Equal(12, f.dgvInformes.RowCount)
        f.chkFamNotText.Checked = True

        Elegir(1, Sub() f.btnListFamilias.PerformClick())
        f.chkFamilias.Checked = True
        f.btnMostrar.PerformClick()
        ' Row 1 of the family listing gives invoices 1, 1, 2 and 4, totalling 20 + 5 + 10 + 20 =
        ' 55.
        Assert.Equal("1,1,2,4", Columna(f.dgvInformes, "Numero"))
        Assert.Equal("55,00", f.lblImporte.Text)
        f.chkFamilias.Checked = False

        Elegir(0, Sub() f.btnListClientes.PerformClick())
        f.chkCliente.Checked = True
        f.btnMostrar.PerformClick()
        ' Row 0 is ALFA SL, whose lines on invoices 1 and 3 total 20 + 5 + 4 = 29.
        Assert.Equal("29,00", f.lblImporte.Text)
        f.chkCliente.Checked = False

        Elegir(0, Sub() f.btnListProductos.PerformClick())
        f.chkProductos.Checked = True
        f.btnMostrar.PerformClick()
        ' The chosen product appears only on invoices 1, 2 and 4.
        Assert.Equal("1,2,4", Columna(f.dgvInformes, "Numero"))
        f.chkProductos.Checked = False

        ' Un número que no cabe en un Long hace fallar el filtro, y se avisa.
        f.txtNumFraFin.Text = "99999999999999999999"
        f.chkNumFacturas.Checked = True
        Assert.True(Avisa(Sub() f.btnMostrar.PerformClick()))

        f.txtNumFraIni.Text = "2"
        f.txtNumFraFin.Text = "4"
        f.chkNumFacturas.Checked = True
        Teclear(f.txtFechaIni, "0103")
        Teclear(f.txtFechaFin, "3105" & Año.Substring(2))
        f.chkFechasFacturas.Checked = True
        f.btnMostrar.PerformClick()
        ' Numbers 2 to 4 inside the date range leave invoice 2's Tablero and invoice 3's Tornillo,
        ' 10 + 4 = 14. Invoice 4 falls outside the dates.
        Assert.Equal("Tablero,Tornillo", Columna(f.dgvInformes, "Concepto"))
        Assert.Equal("14,00", f.lblImporte.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub EmisionDeAlbaranesFiltraYGuardaLasMarcas()
        Datos()
        Formas.Forms.MDIFra.mnuInfEmiAlb.PerformClick()
        Dim f As frmFraEmiAlb = Formas.Forms.frmFraEmiAlb
        f.btnMostrar.PerformClick()
        Assert.Equal("1,2,3,4,5,6", Columna(f.dgvFacturas, "Numero"))
        ' FraNum is 0 for albarán 5, which was not billed. The six albaranes total 72.60 + 6.05 =
        ' 78.65.
        Assert.Equal("1,2,3,4,0,5", Columna(f.dgvFacturas, "FraNum"))
        Assert.Equal("78,65", f.lblImporte.Text)

        Elegir(1, Sub() f.btnListClientes.PerformClick())
        f.chkCliente.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("2,4,6", Columna(f.dgvFacturas, "Numero"))
        f.chkCliente.Checked = False

        ' Entre fechas sin fechas escritas: la consulta falla, y se avisa.
        f.chkFechasFacturas.Checked = True
        Assert.True(Avisa(Sub() f.btnMostrar.PerformClick()))
        f.chkFechasFacturas.Checked = False

        f.txtNumFraIni.Text = "3"
        f.txtNumFraFin.Text = "6"
        f.chkNumFacturas.Checked = True
        Teclear(f.txtFechaIni, "0105")
        Teclear(f.txtFechaFin, "3110" & Año.Substring(2))
        f.chkFechasFacturas.Checked = True
        f.btnMostrar.PerformClick()
        ' Albaranes 3, 4 and 5 match both numbers and dates, 4.84 + 24.20 + 6.05 = 35.09. Albarán
        ' 6 is outside the dates.
        Assert.Equal("3,4,5", Columna(f.dgvFacturas, "Numero"))
        Assert.Equal("35,09", f.lblImporte.Text)

        ' La marca de la fila actual se guarda al pulsar Mostrar.
        Marcar(f.dgvFacturas, "Sel", 2)
        f.chkSelec.Checked = True
        f.btnMostrar.PerformClick()
        Assert.Equal("5", Columna(f.dgvFacturas, "Numero"))
        f.chkSelec.Checked = False
        f.btnMostrar.PerformClick()
        ' The header click marks Impr only on the rows still shown by the number and date filters,
        ' 3, 4 and 5, not on all six albaranes.
        Cabecera(f.dgvFacturas, "Impr", MouseButtons.Left)
        ' Row 0 is albarán 3. Its mark is stored when the form closes, joining albarán 5 marked
        ' earlier.
        Marcar(f.dgvFacturas, "Sel", 0)
        f.Close()
        Assert.Equal("3,5|3,4,5", BaseDePrueba.Sql("SELECT (SELECT group_concat(Numero) FROM Albaranes WHERE Sel = 1) || '|' || (SELECT group_concat(Numero) FROM Albaranes WHERE Impr = 1)"))
    End Sub

    <Fact>
    Public Sub EmisionDeFacturasFiltraYEmiteLasMarcadas()
        Datos()
        Formas.Forms.MDIFra.mnuInfEmiFras.PerformClick()
        Dim f As frmFraEmiFras = Formas.Forms.frmFraEmiFras
        f.btnMostrar.PerformClick()
        Assert.Equal("1,2,3,4,5", Columna(f.dgvFacturas, "Numero"))
        Assert.Equal("72,60", f.lblImporte.Text)
        ' Sin fechas escritas, Mostrar avisa del fallo.
        f.chkFechasFacturas.Checked = True
        Assert.True(Avisa(Sub() f.btnMostrar.PerformClick()))

        Elegir(1, Sub() f.btnListClientes.PerformClick())
        f.chkCliente.Checked = True
        Teclear(f.txtFechaIni, "0109")
        Teclear(f.txtFechaFin, "3112" & Año.Substring(2))
        f.chkFechasFacturas.Checked = True
        f.btnMostrar.PerformClick()
        ' BETA SA's invoices inside the range are 4 and 5, 24.20 + 1.21 = 25.41.
        Assert.Equal("4,5", Columna(f.dgvFacturas, "Numero"))
        Assert.Equal("25,41", f.lblImporte.Text)

        Marcar(f.dgvFacturas, "Sel", 1)
        ' Emitir passes a query of the marked invoices, here only invoice 5 from row 1. Closing
        ' stores that mark in the table.
        f.mnuImpEmitir.PerformClick()
        Assert.Equal("5", Impreso("Numero"))
        Formas.Forms.frmFraImpresos.Close()
        f.Close()
        Assert.Equal(5L, BaseDePrueba.Sql("SELECT Numero FROM Facturas WHERE Sel = 1"))
    End Sub

    <Fact>
    Public Sub FechaDeCuatroOSeisCifrasSeCompletaYLoQueNoEsFechaCaeEnHoy()
        Datos()
        Dim f As frmFraRecibos = Recibos()
        Teclear(f.txtFechaIni, "0503")
        Assert.Equal("05/03/" & Año, f.txtFechaIni.Text)
        ' Six digits give day, month and a two-digit year, completed to four digits.
        Teclear(f.txtFechaFin, "050324")
        Assert.Equal("05/03/2024", f.txtFechaFin.Text)
        ' Text that is not a valid date is replaced by today's date.
        Teclear(f.txtFechaFin, "9999")
        Assert.Equal(Now.ToString("dd/MM/yyyy"), f.txtFechaFin.Text)
        f.Close()
    End Sub

End Class
