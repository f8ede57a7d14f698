Imports System.Drawing.Printing

''' <summary>
''' frmFraImpresos como lo llaman sus llamadores (Numero o QryDs, PrintDoc, Show), contando las
''' páginas que dibuja fuera de pantalla, y las reglas de CNtoL que usan los recibos.
''' </summary>
Public Class ImpresosTests

    ''' <summary>
    ''' The inner joins return only receipts whose client and EstRec rows both exist. Callers append
    ''' their own ORDER BY.
    ''' </summary>
    Private Const QRY_RECIBOS As String = "SELECT Recibos.Sel, Recibos.Impr, Recibos.Rec_Id, Recibos.Numero, Recibos.NPlazo, Recibos.TPlazo, Clientes.Cl_Id," _
        & " Clientes.Nombre AS CliNombre, Recibos.Importe, Recibos.Fecha, Recibos.Vto, Recibos.ER_Id, EstRec.Nombre AS ERNombre, Clientes.Banco," _
        & " Clientes.NIF, Clientes.BIC, Clientes.IBAN, Clientes.Direccion, Clientes.CodPostal, Clientes.Poblacion, Clientes.Provincia, Recibos.Fra_Id" _
        & " FROM EstRec INNER JOIN (Recibos INNER JOIN Clientes ON Recibos.Cl_Id = Clientes.Cl_Id) ON Recibos.ER_Id = EstRec.ER_Id"

    ''' <summary>
    ''' The form as a caller reaches it, after the caller's own sets and Show.
    ''' </summary>
    Private Function Abrir(ByVal printDoc As String, Optional ByVal numero As Long = 0, Optional ByVal qryDs As String = Nothing) As frmFraImpresos
        Dim f As frmFraImpresos = Global.WindowsApplication1.My.MyProject.Forms.frmFraImpresos
        If numero <> 0 Then f.Numero = numero
        If qryDs IsNot Nothing Then f.QryDs = qryDs
        f.PrintDoc = printDoc
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' Pages the form's document makes when printed to a preview.
    ''' </summary>
    Private Function Paginas(ByVal f As frmFraImpresos) As Integer
        ' The preview controller renders pages into memory instead of a printer. Its page-info
        ' array length is the page count.
        Dim c As New PreviewPrintController
        f.pdImpreso.PrintController = c
        f.pdImpreso.Print()
        Return c.GetPreviewPageInfo().Length
    End Function

    Private Sub Clientes(ByVal n As Integer)
        ' Client i gets code CL plus i padded to seven digits, and name number n+1-i. With n = 60,
        ' CL0000001 is Cliente 060 and CL0000060 is Cliente 001, so sorting by name reverses code
        ' order.
        For i As Integer = 1 To n
            BaseDePrueba.Sql("INSERT INTO Clientes (Codigo, Nombre, Direccion, Poblacion, NIF, FP_Id, RIva_Id, ImpAlbValor) VALUES ('CL" & Format(i, "0000000") _
                             & "', 'Cliente " & Format(n + 1 - i, "000") & "', 'C/ Mayor " & i & "', 'LOGROÑO', 'B" & i & "', 1, 1, 1)")
        Next
    End Sub

    ''' <summary>
    ''' A product of family PINT (Prod_Id 2) beside the seeded TEXTO (Prod_Id 1, family TEXT).
    ''' </summary>
    Private Sub Producto()
        BaseDePrueba.Sql("INSERT INTO Familias (Nombre, Nemo) VALUES ('PINT', 'PI')")
        BaseDePrueba.Sql("INSERT INTO Productos (Codigo, Nombre, Fam_Id, Iva_Id) VALUES ('PR0000001', 'Pintura', 2, 1)")
    End Sub

    ''' <summary>
    ''' A line of the note or invoice id; a text line (no amount) goes on the TEXTO product.
    ''' </summary>
    Private Sub Linea(ByVal clave As String, ByVal id As Long, ByVal linea As Integer, ByVal doc As String, ByVal concepto As String,
                      Optional ByVal importe As String = "NULL", Optional ByVal iva As Integer = 1)
        ' A text line, whose amount is the literal NULL, goes on family and product 1. A priced
        ' line goes on 2. The amount is written into the SQL as given, and the same number fills
        ' LineaAlb and LineaFra.
        Dim prod As Integer = If(importe = "NULL", 1, 2)
        BaseDePrueba.Sql("INSERT INTO Detalles (" & clave & ", LineaAlb, LineaFra, Doc, Fam_Id, Prod_Id, Concepto, Unidades, Precio, Dto, Importe, Iva_Id)" _
                         & " VALUES (" & id & ", " & linea & ", " & linea & ", '" & doc & "', " & prod & ", " & prod & ", '" & concepto & "', 1, " & importe & ", 0, " & importe & ", " & iva & ")")
    End Sub

    <Fact>
    Public Sub ListadoDeClientesPasaDePaginaYSeLeeOtraVezAlCambiarPrintDoc()
        BaseDePrueba.Nueva()
        Clientes(60)
        Dim f As frmFraImpresos = Abrir("Clientes")
        Assert.Equal(60, f.mDatos.Rows.Count)
        Assert.Equal("CL0000001", f.mDatos.Rows(0)("Codigo"))
        ' Sixty rows filling two pages means a page holds at least 30 and fewer than 60 clients.
        Assert.Equal(2, Paginas(f))
        ' PrintDoc set on the open window reads again, here sorted by name.
        f.PrintDoc = "Clientes Alf"
        ' Sorted by name, the first row is Cliente 001, which is code CL0000060.
        Assert.Equal("Cliente 001", f.mDatos.Rows(0)("Nombre"))
        f.Close()
    End Sub

    <Fact>
    Public Sub AgendaDeClientesUnBloquePorCliente()
        BaseDePrueba.Nueva()
        Clientes(25)
        Dim f As frmFraImpresos = Abrir("Clientes Agenda Alf")
        Assert.Equal(25, f.mDatos.Rows.Count)
        ' Twenty-five clients over three pages means between 9 and 12 clients per page.
        Assert.Equal(3, Paginas(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub AlbaranValoradoDejaFueraLasLineasDeFacturaYSumaSuIva()
        BaseDePrueba.Nueva()
        Clientes(1)
        BaseDePrueba.Sql("INSERT INTO Iva (Nombre, Iva, Rec) VALUES ('General', 21, 5.2)")
        BaseDePrueba.Sql("INSERT INTO Albaranes (Numero, Fecha, Cl_Id, FP_Id, RIva_Id, FraNum) VALUES (7, '2024-03-05 00:00:00', 1, 1, 1, 0)")
        Producto()
        Linea("Alb_Id", 1, 1, "F", "Albaran 7 de 05/03/2024")
        Linea("Alb_Id", 1, 2, "A", "Entrega en obra")
        Linea("Alb_Id", 1, 3, "T", "Pintura", "100", 2)
        Linea("Alb_Id", 1, 4, "T", "Brochas", "10.05", 2)
        Dim f As frmFraImpresos = Abrir("Albaran", 7)
        Assert.Equal(1, Paginas(f))
        Assert.Equal(New String() {"Entrega en obra", "Pintura", "Brochas"}, Array.ConvertAll(f.mLineas, Function(l) CStr(l("Concepto"))))
        ' 100 + 10.05 at 21%: 21.00 + 2.11 (each line rounded), no surcharge outside régimen 2.
        Assert.Equal(133.16, f.mTotal, 2)
        f.Close()
    End Sub

    <Fact>
    Public Sub FacturaEnRecargoDesglosaPorTipoYDejaFueraLasLineasDeAlbaran()
        BaseDePrueba.Nueva()
        Clientes(1)
        BaseDePrueba.Sql("INSERT INTO Iva (Nombre, Iva, Rec) VALUES ('General', 21, 5.2)")
        BaseDePrueba.Sql("INSERT INTO Iva (Nombre, Iva, Rec) VALUES ('Superreducido', 4, 0.5)")
        ' RIva_Id 2 is the regime that adds the surcharge. General and Superreducido get tax ids 2
        ' and 3 beside the seeded id 1.
        BaseDePrueba.Sql("INSERT INTO Facturas (Numero, Fecha, Cl_Id, FP_Id, RIva_Id) VALUES (3, '2024-03-05 00:00:00', 1, 1, 2)")
        Producto()
        Linea("Fra_Id", 1, 1, "A", "Solo en el albaran")
        Linea("Fra_Id", 1, 2, "F", "Albaran 7 de 05/03/2024")
        Linea("Fra_Id", 1, 3, "T", "Pintura", "100", 2)
        Linea("Fra_Id", 1, 4, "T", "Libro", "50", 3)
        BaseDePrueba.Sql("INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, Importe, Fecha, Vto, NPlazo, TPlazo) VALUES ('FRA 0003', 1, 1, 178.45, '2024-03-05 00:00:00', '2024-03-05 00:00:00', 1, 1)")
        Dim f As frmFraImpresos = Abrir("Factura", 3)
        Assert.Equal(1, Paginas(f))
        ' Of the four lines, the A line is left out, leaving three.
        Assert.Equal(3, f.mLineas.Length)
        Assert.Equal(2, f.mIvas.Count)
        ' Each rate's surcharge is computed on its own base: 5.2% of 100 is 5.20, and 0.5% of 50
        ' is 0.25.
        Assert.Equal(5.2, f.mIvas(0).cRec, 2)
        Assert.Equal(0.25, f.mIvas(1).cRec, 2)
        ' 100 + 21 + 5.20 and 50 + 2 + 0.25.
        Assert.Equal(178.45, f.mTotal, 2)
        f.Close()
    End Sub

    <Fact>
    Public Sub EmisionDeFacturasUnaTrasOtra()
        BaseDePrueba.Nueva()
        Clientes(2)
        For i As Integer = 1 To 2
            BaseDePrueba.Sql("INSERT INTO Facturas (Numero, Fecha, Cl_Id, FP_Id, RIva_Id, Sel) VALUES (" & i & ", '2024-03-05 00:00:00', " & i & ", 1, 1, 1)")
            Linea("Fra_Id", i, 1, "T", "Trabajos")
        Next
        ' Only invoices with Sel true are read, one per client. Two invoices print on two pages,
        ' one page each.
        Dim f As frmFraImpresos = Abrir("EmiFacturas", qryDs:="SELECT Facturas.Sel, Facturas.Impr, Facturas.Fra_Id, Facturas.Numero, Facturas.Fecha, Clientes.Nombre," _
            & " Facturas.Importe, Facturas.Cl_Id, Facturas.FP_Id FROM Facturas INNER JOIN Clientes ON Facturas.Cl_Id = Clientes.Cl_Id WHERE (Facturas.Sel = True) ORDER BY Facturas.Numero")
        Assert.Equal(2, f.mDatos.Rows.Count)
        Assert.Equal(2, Paginas(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub RecibosTresPorPaginaYRemesaConSuTotal()
        BaseDePrueba.Nueva()
        Clientes(1)
        For i As Integer = 1 To 4
            ' Amounts are built as i followed by 0.25, giving 10.25, 20.25, 30.25 and 40.25, with
            ' due dates one month apart. They total 101.00.
            BaseDePrueba.Sql("INSERT INTO Recibos (Numero, Cl_Id, Fra_Id, Importe, Fecha, Vto, NPlazo, TPlazo) VALUES ('FRA 0001', 1, 1, " & i & "0.25, '2024-03-05 00:00:00', '2024-0" & i & "-05 00:00:00', " & i & ", 4)")
        Next
        Dim f As frmFraImpresos = Abrir("Recibos", qryDs:=QRY_RECIBOS & " ORDER BY Recibos.Vto")
        Assert.Equal(4, f.mDatos.Rows.Count)
        ' At three receipts per page, four receipts need two pages.
        Assert.Equal(2, Paginas(f))
        ' QryDs is set again before PrintDoc because assigning PrintDoc makes the form read its
        ' rows with the current query.
        f.QryDs = QRY_RECIBOS & " ORDER BY Recibos.Vto"
        f.PrintDoc = "RemesaCta"
        ' The remittance lists all four receipts on one page, and its total is their sum, 101.00.
        Assert.Equal(1, Paginas(f))
        Assert.Equal(101.0, f.mTotal, 2)
        f.Close()
    End Sub

    <Fact>
    Public Sub ImpresosEnBlancoNoLeenLaBaseDeDatos()
        ' With no connection, these blank forms still produce one page each. mDatos stays Nothing
        ' because no rows are read.
        modSyroRex.ConexionConBD = Nothing
        For Each documento As String In {"Resguardo de Deposito", "Orden de Reparacion", "Presupuesto Blanco", "Albaran Blanco", "Factura Blanca"}
            Dim f As frmFraImpresos = Abrir(documento)
            Assert.Null(f.mDatos)
            Assert.Equal(1, Paginas(f))
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub CNtoLImportesEnteros()
        Assert.Equal("Cien euros", modSyroRex.CNtoL(100, 2, True, "euros", "céntimos"))
        Assert.Equal("Trece euros con cero céntimos", modSyroRex.CNtoL(12.999, 2, True, "euros", "céntimos"))
    End Sub

    <Fact>
    Public Sub CNtoLCentimosYMenosDeUnEuro()
        Assert.Equal("Doce euros con cincuenta céntimos", modSyroRex.CNtoL(12.5, 2, True, "euros", "céntimos"))
        Assert.Equal("Treinta y tres euros con veintinueve céntimos", modSyroRex.CNtoL(33.29, 2, True, "euros", "céntimos"))
        ' Amounts under one euro still name zero euros before the cents.
        Assert.Equal("Cero euros con cincuenta céntimos", modSyroRex.CNtoL(0.5, 2, True, "euros", "céntimos"))
        Assert.Equal("Cero euros con cinco céntimos", modSyroRex.CNtoL(0.05, 2, True, "euros", "céntimos"))
        Assert.Equal("Cero euros con noventa y nueve céntimos", modSyroRex.CNtoL(0.99, 2, True, "euros", "céntimos"))
    End Sub

    <Fact>
    Public Sub CNtoLMilesYMillones()
        Assert.Equal("Mil doscientos treinta y cuatro euros con cincuenta y seis céntimos", modSyroRex.CNtoL(1234.56, 2, True, "euros", "céntimos"))
        ' A single million is written as Un millón, followed by the thousands and units.
        Assert.Equal("Un millón doscientos treinta y cuatro mil quinientos sesenta y siete euros con ochenta y nueve céntimos",
                     modSyroRex.CNtoL(1234567.89, 2, True, "euros", "céntimos"))
    End Sub

End Class
