Imports System.Data.OleDb
Imports System.Drawing.Printing
''' <summary>
''' Ventana de impresión. El llamador pone Numero o QryDs, después PrintDoc, y llama a Show. La
''' ventana lee los datos al cargarse (y otra vez cuando se cambia PrintDoc con la ventana abierta),
''' los dibuja con pdImpreso y los muestra en ppcImpreso, desde donde se imprimen. No cambia datos.
''' </summary>
Public Class frmFraImpresos

    ''' <summary>
    ''' Kind of document, each with its drawing routine. Albaran and Factura with no data are the
    ''' blank forms of the same shape; Formulario is the deposit slip and the repair order.
    ''' </summary>
    Private Enum Impreso
        Ninguno
        Listado
        Agenda
        Albaran
        Factura
        Recibos
        Formulario
    End Enum

    ''' <summary>
    ''' A column of a printed table: the query's field, its title, its relative width and whether
    ''' it is right-aligned.
    ''' </summary>
    Private Structure Columna
        Public Campo, Titulo As String
        Public Ancho As Single
        Public Derecha As Boolean
    End Structure

    Private Shared ReadOnly fEmpresa As New Font("Arial", 12, FontStyle.Bold)
    Private Shared ReadOnly fTitulo As New Font("Arial", 14, FontStyle.Bold)
    Private Shared ReadOnly fNormal As New Font("Arial", 9)
    Private Shared ReadOnly fNegrita As New Font("Arial", 9, FontStyle.Bold)
    Private Shared ReadOnly fTabla As New Font("Arial", 8)
    Private Shared ReadOnly fTablaN As New Font("Arial", 8, FontStyle.Bold)
    Private Shared ReadOnly fPeque As New Font("Arial", 7)

    ' Height kept for the foot of every page, in hundredths of an inch like all the drawing.
    Private Const ALTO_PIE As Single = 20

    Private mPrintDoc As String
    Private mQryDs As String
    Private mNumero As Long

    Private mCargado As Boolean
    Private mTotalPaginas As Integer

    Private mTipo As Impreso
    Private mPorNumero As Boolean
    Private mTitulo, mSubtitulo, mSql, mClave, mColTotal As String
    Private mColumnas() As Columna
    Private mLineasTabla, mVtosTabla As DataTable

    ''' <summary>
    ''' The rows printed: the list's, the receipts, or the headers of the notes or invoices (with
    ''' their client and payment form). Nothing on blank forms.
    ''' </summary>
    Friend mDatos As DataTable
    ''' <summary>The printed lines of the current note or invoice.</summary>
    Friend mLineas() As DataRow
    ''' <summary>The VAT breakdown by rate of the current note or invoice.</summary>
    Friend mIvas As List(Of datIva)
    ''' <summary>The list's total, or the total of the current note or invoice.</summary>
    Friend mTotal As Double

    ' Drawing state: current document and row, and pages of the document and of the whole run.
    Private mDoc, mFila, mPagina, mPaginas As Integer
    Private mVtos() As DataRow
    Private mValorado As Boolean
    Private mBase, mCuota As Double

    Public Property PrintDoc() As String
        Get
            Return mPrintDoc
        End Get
        Set(ByVal value As String)
            mPrintDoc = value
            ' PrintDoc is the last member a caller sets, so Numero and QryDs are in place here.
            ' The first time, Load prepares the document.
            If mCargado Then Preparar()
        End Set
    End Property
    Public Property QryDs() As String
        Get
            Return mQryDs
        End Get
        Set(ByVal value As String)
            mQryDs = value
        End Set
    End Property
    Public Property Numero() As Long
        Get
            Return mNumero
        End Get
        Set(ByVal value As Long)
            mNumero = value
        End Set
    End Property

    ''' <summary>
    ''' With the main window up, the window is an MDI child from the start: under Mono, setting
    ''' MdiParent in Load while another child is open maximized recreates the window and hangs
    ''' waiting for it. (A child of a main window not shown is never shown, so then Load sets it.)
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If MDIFra.Visible Then Me.MdiParent = MDIFra
    End Sub

    Private Sub frmFraImpresos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.MdiParent Is Nothing Then Me.MdiParent = MDIFra
        Me.WindowState = FormWindowState.Maximized
        pdImpreso.DefaultPageSettings.Margins = New Margins(50, 50, 50, 50)
        mCargado = True
        Preparar()
    End Sub

    ''' <summary>
    ''' Picks the drawing, title, columns and query of PrintDoc, reads the data and shows the
    ''' preview, or says that there is nothing to print and shows nothing.
    ''' </summary>
    Private Sub Preparar()
        Dim hay As Boolean = False

        mTipo = Impreso.Listado
        mPorNumero = (mPrintDoc = "Albaran" OrElse mPrintDoc = "Factura")
        mSql = Nothing
        mClave = Nothing
        mColTotal = Nothing
        mSubtitulo = ""
        mDatos = Nothing
        Select Case mPrintDoc
            Case "Clientes", "Clientes Alf"
                mTitulo = "LISTADO DE CLIENTES"
                mSql = "SELECT * FROM Clientes ORDER BY " & If(mPrintDoc = "Clientes", "Codigo", "Nombre")
                mColumnas = {Col("Codigo", "Código", 11), Col("Nombre", "Nombre", 26), Col("Direccion", "Dirección", 26),
                             Col("Poblacion", "Población", 18), Col("NIF", "NIF", 11)}
            Case "Clientes Agenda", "Clientes Agenda Alf"
                mTipo = Impreso.Agenda
                mTitulo = "AGENDA DE CLIENTES"
                mSql = "SELECT * FROM Clientes ORDER BY " & If(mPrintDoc = "Clientes Agenda", "Codigo", "Nombre")
            Case "Productos", "Productos Alf"
                mTitulo = "LISTADO DE PRODUCTOS"
                mSql = "SELECT Productos.Codigo, Productos.Nombre, Familias.Nombre AS FamNombre, Productos.Precio, Productos.Dto, Iva.Iva" _
                     & " FROM Familias INNER JOIN (Productos INNER JOIN Iva ON Productos.Iva_Id = Iva.Iva_Id)" _
                     & " ON Familias.Fam_Id = Productos.Fam_Id ORDER BY Productos." & If(mPrintDoc = "Productos", "Codigo", "Nombre")
                mColumnas = {Col("Codigo", "Código", 12), Col("Nombre", "Nombre", 34), Col("FamNombre", "Familia", 20),
                             Col("Precio", "Precio", 12, True), Col("Dto", "% Dto", 9, True), Col("Iva", "% Iva", 9, True)}
            Case "FP"
                mTitulo = "FORMAS DE PAGO"
                mSql = "SELECT * FROM FP ORDER BY Nombre"
                mColumnas = {Col("Nombre", "Nombre", 40), Col("Plazos", "Plazos", 12, True), Col("PDias", "Días al 1er Vto.", 16, True),
                             Col("MDias", "Días entre Vtos.", 16, True), Col("DM", "Días / Meses", 16)}
            Case "Iva"
                mTitulo = "TIPOS DE IVA"
                mSql = "SELECT * FROM Iva ORDER BY Iva"
                mColumnas = {Col("Nombre", "Nombre", 50), Col("Iva", "% IVA", 25, True), Col("Rec", "% Recargo Equiv.", 25, True)}
            Case "Familias"
                mTitulo = "FAMILIAS"
                mSql = "SELECT * FROM Familias ORDER BY Nombre"
                mColumnas = {Col("Nombre", "Nombre", 70), Col("Nemo", "Nemo", 30)}
            Case "ListAlbaranes"
                mTitulo = "LISTADO DE ALBARANES"
                mSql = mQryDs
                mClave = "Alb_Id"
                mColTotal = "Importe"
                mColumnas = {Col("Numero", "Albarán Nº", 14, True), Col("Fecha", "Fecha", 14), Col("Nombre", "Cliente", 44),
                             Col("Importe", "Importe", 16, True), Col("FraNum", "Factura Nº", 12, True)}
            Case "ListFacturas"
                mTitulo = "LISTADO DE FACTURAS"
                mSql = mQryDs
                mClave = "Fra_Id"
                mColTotal = "Importe"
                mColumnas = {Col("Numero", "Factura Nº", 14, True), Col("Fecha", "Fecha", 14), Col("Nombre", "Cliente", 52),
                             Col("Importe", "Importe", 20, True)}
            Case "ListRecibos"
                mTitulo = "LISTADO DE RECIBOS"
                mSql = mQryDs
                mClave = "Rec_Id"
                mColTotal = "Importe"
                mColumnas = {Col("Numero", "Número", 12), Col("Plazo", "Plazo", 7), Col("CliNombre", "Cliente", 33),
                             Col("Importe", "Importe", 13, True), Col("Fecha", "Fecha", 11), Col("Vto", "Vto.", 11), Col("ERNombre", "Estado", 13)}
            Case "Remesa", "RemesaCta"
                mTitulo = "REMESA DE RECIBOS"
                mSubtitulo = "Banco: " & regEmp.Banco & "     BIC: " & regEmp.BIC & "     IBAN: " & regEmp.IBAN
                mSql = mQryDs
                mClave = "Rec_Id"
                mColTotal = "Importe"
                mColumnas = {Col("Numero", "Número", 9), Col("Plazo", "Plazo", 6), Col("CliNombre", "Cliente", 30), Col("NIF", "NIF", 11),
                             Col("Vto", "Vto.", 11), Col("Importe", "Importe", 11, True), Col("Banco", "Banco", 13)}
                If mPrintDoc = "RemesaCta" Then
                    mColumnas = {mColumnas(0), mColumnas(1), Col("CliNombre", "Cliente", 19), mColumnas(3), mColumnas(4), mColumnas(5), mColumnas(6),
                                 Col("Cuenta", "BIC / IBAN", 24)}
                End If
            Case "Recibos"
                mTipo = Impreso.Recibos
                mTitulo = "RECIBOS"
                mSql = mQryDs
                mClave = "Rec_Id"
            Case "Albaran", "EmiAlbaranes", "Albaran Blanco"
                mTipo = Impreso.Albaran
                mTitulo = "ALBARÁN"
                mClave = "Alb_Id"
                If mPrintDoc = "EmiAlbaranes" Then mSql = mQryDs
            Case "Factura", "EmiFacturas", "Factura Blanca", "Presupuesto Blanco"
                mTipo = Impreso.Factura
                mTitulo = If(mPrintDoc = "Presupuesto Blanco", "PRESUPUESTO", "FACTURA")
                mClave = "Fra_Id"
                If mPrintDoc = "EmiFacturas" Then mSql = mQryDs
            Case "Resguardo de Deposito"
                mTipo = Impreso.Formulario
                mTitulo = "RESGUARDO DE DEPÓSITO"
            Case "Orden de Reparacion"
                mTipo = Impreso.Formulario
                mTitulo = "ORDEN DE REPARACIÓN"
            Case Else
                mTipo = Impreso.Ninguno
                mTitulo = ""
        End Select

        If mTipo = Impreso.Formulario OrElse mPrintDoc = "Albaran Blanco" OrElse mPrintDoc = "Factura Blanca" OrElse mPrintDoc = "Presupuesto Blanco" Then
            ' Blank forms read no table: the Documentos menu works with no database open.
            hay = True
        ElseIf mTipo <> Impreso.Ninguno Then
            Try
                hay = LeerDatos()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

        Me.Text = "Impresos - " & mTitulo
        pdImpreso.DocumentName = mTitulo
        mTotalPaginas = 0
        If Not hay Then
            ppcImpreso.Visible = False
            MostrarPagina()
            MsgBox("No hay nada que imprimir.", MsgBoxStyle.Information)
            Exit Sub
        End If
        If mColTotal IsNot Nothing Then
            mTotal = 0
            For Each fila As DataRow In mDatos.Rows
                mTotal += ValCDbl(fila(mColTotal))
            Next
        End If
        ppcImpreso.StartPage = 0
        ppcImpreso.InvalidatePreview()
        ppcImpreso.Visible = True
    End Sub

    Private Function Col(ByVal campo As String, ByVal titulo As String, ByVal ancho As Single, Optional ByVal derecha As Boolean = False) As Columna
        Dim c As Columna
        c.Campo = campo
        c.Titulo = titulo
        c.Ancho = ancho
        c.Derecha = derecha
        Return c
    End Function

    ''' <summary>
    ''' Reads the rows of the document: those of mSql, or the note or invoice with Numero.
    ''' Notes and invoices then get their header with client and payment form, their lines and
    ''' (invoices) their due dates. False when there is no query, no number, or no rows, or when
    ''' the query lacks mClave (a caller's query can be left as its SUM query).
    ''' </summary>
    Private Function LeerDatos() As Boolean
        Dim lista As New DataTable
        Dim tabla As String = If(mTipo = Impreso.Albaran, "Albaranes", "Facturas")
        Dim documento As Boolean = (mTipo = Impreso.Albaran OrElse mTipo = Impreso.Factura)

        If mPorNumero Then
            If mNumero = 0 Then Return False
        ElseIf mSql = "" Then
            Return False
        End If

        If ConexionConBD.State = ConnectionState.Closed Then ConexionConBD.Open()
        Try
            If mPorNumero Then
                Leer(lista, "SELECT " & mClave & " FROM " & tabla & " WHERE Numero = ?", mNumero)
            Else
                Leer(lista, mSql)
            End If
            If mClave IsNot Nothing AndAlso Not lista.Columns.Contains(mClave) Then Return False
            If Not documento Then
                mDatos = lista
                Return mDatos.Rows.Count > 0
            End If

            mDatos = New DataTable
            mLineasTabla = New DataTable
            mVtosTabla = New DataTable
            For Each fila As DataRow In lista.Rows
                Leer(mDatos, "SELECT " & tabla & ".*, Clientes.Codigo, Clientes.Nombre, Clientes.Direccion, Clientes.CodPostal," _
                           & " Clientes.Poblacion, Clientes.Provincia, Clientes.NIF, Clientes.Banco, Clientes.BIC, Clientes.IBAN," _
                           & " Clientes.ImpAlbValor, FP.Nombre AS FPNombre" _
                           & " FROM (" & tabla & " INNER JOIN Clientes ON " & tabla & ".Cl_Id = Clientes.Cl_Id)" _
                           & " LEFT JOIN FP ON " & tabla & ".FP_Id = FP.FP_Id WHERE " & tabla & "." & mClave & " = ?", fila(mClave))
                Leer(mLineasTabla, "SELECT Detalles.Alb_Id, Detalles.Fra_Id, Detalles.LineaAlb, Detalles.LineaFra, Detalles.Doc," _
                                 & " Familias.Nombre, Productos.Codigo, Detalles.Concepto, Detalles.Unidades, Detalles.Precio," _
                                 & " Detalles.Dto, Detalles.Importe, Detalles.Iva_Id, Iva.Iva, Iva.Rec" _
                                 & " FROM Iva INNER JOIN (Detalles INNER JOIN (Productos INNER JOIN Familias" _
                                 & " ON Productos.Fam_Id = Familias.Fam_Id) ON Detalles.Prod_Id = Productos.Prod_Id)" _
                                 & " ON Iva.Iva_Id = Detalles.Iva_Id WHERE Detalles." & mClave & " = ?", fila(mClave))
                If mTipo = Impreso.Factura Then
                    Leer(mVtosTabla, "SELECT Fra_Id, Vto, NPlazo, TPlazo, Importe FROM Recibos WHERE Fra_Id = ?", fila(mClave))
                End If
            Next
            Return mDatos.Rows.Count > 0
        Finally
            ConexionConBD.Close()
        End Try
    End Function

    ''' <summary>
    ''' Adds to tabla the rows of sql, whose ? marks take valores in order.
    ''' </summary>
    Private Sub Leer(ByVal tabla As DataTable, ByVal sql As String, ByVal ParamArray valores() As Object)
        Using da As New OleDbDataAdapter(sql, ConexionConBD)
            For Each valor As Object In valores
                da.SelectCommand.Parameters.AddWithValue("?", valor)
            Next
            da.Fill(tabla)
        End Using
    End Sub

    Private Sub mnuImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImprimir.Click
        If Not ppcImpreso.Visible Then Exit Sub
        Try
            If dlgImprimir.ShowDialog() = DialogResult.OK Then
                ' Mono's preview leaves its own controller on the document, so the printer gets a
                ' standard one and the preview gets its own back.
                Dim controlador As PrintController = pdImpreso.PrintController
                pdImpreso.PrintController = New StandardPrintController
                Try
                    pdImpreso.Print()
                Finally
                    pdImpreso.PrintController = controlador
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuPagInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPagInicio.Click
        IrPagina(0)
    End Sub

    Private Sub mnuPagAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPagAnterior.Click
        IrPagina(ppcImpreso.StartPage - 1)
    End Sub

    Private Sub mnuPagSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPagSiguiente.Click
        IrPagina(ppcImpreso.StartPage + 1)
    End Sub

    Private Sub mnuPagUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPagUltimo.Click
        IrPagina(mTotalPaginas - 1)
    End Sub

    Private Sub mnuSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows page pagina (from 0) of the preview, kept within the pages made.
    ''' </summary>
    Private Sub IrPagina(ByVal pagina As Integer)
        If mTotalPaginas = 0 OrElse Not ppcImpreso.Visible Then Exit Sub
        ppcImpreso.StartPage = Math.Max(0, Math.Min(pagina, mTotalPaginas - 1))
        MostrarPagina()
    End Sub

    Private Sub MostrarPagina()
        lblPagina.Text = "Página " & If(mTotalPaginas = 0, 0, ppcImpreso.StartPage + 1) & " de " & mTotalPaginas
    End Sub

    Private Sub pdImpreso_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles pdImpreso.BeginPrint
        mDoc = 0
        mFila = 0
        mPagina = 0
        mPaginas = 0
        If mTipo = Impreso.Albaran OrElse mTipo = Impreso.Factura Then EmpezarDocumento()
    End Sub

    Private Sub pdImpreso_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles pdImpreso.PrintPage
        mPagina += 1
        mPaginas += 1
        Select Case mTipo
            Case Impreso.Listado
                ImprimirListado(e)
            Case Impreso.Agenda
                ImprimirAgenda(e)
            Case Impreso.Albaran, Impreso.Factura
                ImprimirDocumento(e)
            Case Impreso.Recibos
                ImprimirRecibos(e)
            Case Impreso.Formulario
                ImprimirFormulario(e)
        End Select
    End Sub

    Private Sub pdImpreso_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles pdImpreso.EndPrint
        mTotalPaginas = mPaginas
        MostrarPagina()
    End Sub

    ' ---------------------------------------------------------------------------------------
    ' Drawing helpers. Every position is in hundredths of an inch, the unit of the page.
    ' ---------------------------------------------------------------------------------------

    ''' <summary>
    ''' Draws s wrapped in a box of width ancho at (x, y) and returns the height it takes. Empty or
    ''' Nothing text draws nothing and takes one line.
    ''' </summary>
    Private Function Texto(ByVal g As Graphics, ByVal s As String, ByVal f As Font, ByVal x As Single, ByVal y As Single,
                           ByVal ancho As Single, Optional ByVal alineacion As StringAlignment = StringAlignment.Near) As Single
        If String.IsNullOrEmpty(s) Then Return f.GetHeight(g)
        ' Without NoClip, Mono cuts the accents of capitals (Á, Ñ) that rise above the box.
        Using formato As New StringFormat(StringFormatFlags.NoClip)
            formato.Alignment = alineacion
            Dim alto As Single = Math.Max(g.MeasureString(s, f, New SizeF(ancho, 10000), formato).Height, f.GetHeight(g))
            g.DrawString(s, f, Brushes.Black, New RectangleF(x, y, ancho, alto), formato)
            Return alto
        End Using
    End Function

    ''' <summary>
    ''' A rectangle with its caption in small print at the top left.
    ''' </summary>
    Private Sub Caja(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal ancho As Single, ByVal alto As Single, ByVal titulo As String)
        g.DrawRectangle(Pens.Black, x, y, ancho, alto)
        If titulo <> "" Then Texto(g, titulo, fPeque, x + 3, y + 1, ancho - 6)
    End Sub

    ''' <summary>
    ''' The company heading that opens every page: name and contact lines on the left, the
    ''' document's title on the right, and a rule under both. Returns the y below it.
    ''' </summary>
    Private Function Cabecera(ByVal g As Graphics, ByVal r As Rectangle, ByVal titulo As String) As Single
        Dim y As Single = r.Top
        Dim ancho As Single = r.Width * 0.6!
        Texto(g, titulo, fTitulo, r.Left + ancho, y, r.Width - ancho, StringAlignment.Far)
        y += Texto(g, regEmp.Nombre, fEmpresa, r.Left, y, ancho) + 2
        For Each linea As String In {regEmp.Direccion,
                                     Trim(regEmp.CodPostal & " " & regEmp.Poblacion & If(regEmp.Provincia = "", "", " (" & regEmp.Provincia & ")")),
                                     If(regEmp.NIF = "", "", "NIF: " & regEmp.NIF),
                                     Trim(If(regEmp.Telefono1 = "", "", "Tel.: " & regEmp.Telefono1 & "   ") & If(regEmp.Telefono2 = "", "", "Fax: " & regEmp.Telefono2)),
                                     Trim(regEmp.Email & "   " & regEmp.WWW)}
            If linea <> "" Then y += Texto(g, linea, fNormal, r.Left, y, ancho)
        Next
        y += 4
        g.DrawLine(Pens.Black, r.Left, y, r.Right, y)
        Return y + 8
    End Function

    ''' <summary>
    ''' The page number at the foot of the page.
    ''' </summary>
    Private Sub Pie(ByVal g As Graphics, ByVal r As Rectangle)
        Texto(g, "Página " & mPagina, fPeque, r.Left, r.Bottom - ALTO_PIE + 6, r.Width, StringAlignment.Far)
    End Sub

    ''' <summary>
    ''' Widths of the columns, scaled to fill ancho.
    ''' </summary>
    Private Function AnchosColumnas(ByVal columnas() As Columna, ByVal ancho As Single) As Single()
        Dim suma As Single = 0
        Dim resultado(columnas.Length - 1) As Single
        For Each c As Columna In columnas
            suma += c.Ancho
        Next
        For i As Integer = 0 To columnas.Length - 1
            resultado(i) = columnas(i).Ancho * ancho / suma
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Height of a table row: its tallest cell, wrapped to the column, plus a small padding.
    ''' </summary>
    Private Function AltoFila(ByVal g As Graphics, ByVal anchos() As Single, ByVal valores() As String, ByVal f As Font) As Single
        Dim alto As Single = f.GetHeight(g)
        For i As Integer = 0 To valores.Length - 1
            If valores(i) <> "" Then alto = Math.Max(alto, g.MeasureString(valores(i), f, CInt(anchos(i) - 10)).Height)
        Next
        Return alto + 5
    End Function

    ''' <summary>
    ''' Draws one table row at (x, y), a heading on a grey band, and returns its height.
    ''' </summary>
    Private Function Fila(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal columnas() As Columna, ByVal anchos() As Single,
                          ByVal valores() As String, ByVal f As Font, Optional ByVal titulo As Boolean = False) As Single
        Dim alto As Single = AltoFila(g, anchos, valores, f)
        Dim total As Single = 0
        For Each a As Single In anchos
            total += a
        Next
        If titulo Then g.FillRectangle(Brushes.Gainsboro, x, y, total, alto)
        Dim xc As Single = x
        For i As Integer = 0 To valores.Length - 1
            Texto(g, valores(i), f, xc + 5, y + 2, anchos(i) - 10, If(columnas(i).Derecha, StringAlignment.Far, StringAlignment.Near))
            xc += anchos(i)
        Next
        g.DrawLine(If(titulo, Pens.Black, Pens.Silver), x, y + alto, x + total, y + alto)
        Return alto
    End Function

    Private Function Titulos(ByVal columnas() As Columna) As String()
        Return Array.ConvertAll(columnas, Function(c As Columna) c.Titulo)
    End Function

    ''' <summary>
    ''' A field of a row as printed: dates as dd/MM/yyyy, amounts and percentages with two
    ''' decimals, "Plazo" as NPlazo/TPlazo, "DM" in words and "Cuenta" as BIC over IBAN.
    ''' </summary>
    Private Function Valor(ByVal fila As DataRow, ByVal campo As String) As String
        Select Case campo
            Case "Plazo"
                Return fila("NPlazo") & "/" & fila("TPlazo")
            Case "Cuenta"
                Return ValString(fila("BIC")) & vbCrLf & ValString(fila("IBAN"))
            Case "DM"
                Select Case UCase(ValString(fila("DM")))
                    Case "D" : Return "Días"
                    Case "M" : Return "Meses"
                End Select
        End Select
        Dim v As Object = fila(campo)
        If IsDBNull(v) Then Return ""
        If TypeOf v Is Date Then Return Format(v, "dd/MM/yyyy")
        If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return Format(v, "#,##0.00")
        Return v.ToString
    End Function

    ' ---------------------------------------------------------------------------------------
    ' One routine per kind of document.
    ' ---------------------------------------------------------------------------------------

    ''' <summary>
    ''' A list: the heading, the columns' titles, as many rows as fit, and after the last row the
    ''' count and, where there is one, the total.
    ''' </summary>
    Private Sub ImprimirListado(ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.MarginBounds
        Dim y As Single = Cabecera(g, r, mTitulo)
        Dim limite As Single = r.Bottom - ALTO_PIE
        Dim anchos() As Single = AnchosColumnas(mColumnas, r.Width)
        Dim impresas As Integer = 0

        If mSubtitulo <> "" Then y += Texto(g, mSubtitulo, fNegrita, r.Left, y, r.Width) + 6
        y += Fila(g, r.Left, y, mColumnas, anchos, Titulos(mColumnas), fTablaN, True)
        Do While mFila < mDatos.Rows.Count
            Dim valores(mColumnas.Length - 1) As String
            For i As Integer = 0 To mColumnas.Length - 1
                valores(i) = Valor(mDatos.Rows(mFila), mColumnas(i).Campo)
            Next
            If y + AltoFila(g, anchos, valores, fTabla) > limite AndAlso impresas > 0 Then Exit Do
            y += Fila(g, r.Left, y, mColumnas, anchos, valores, fTabla)
            mFila += 1
            impresas += 1
        Loop

        If mFila >= mDatos.Rows.Count Then
            Dim totales(mColumnas.Length - 1) As String
            totales(0) = "Total: " & mDatos.Rows.Count
            If mColTotal IsNot Nothing Then totales(Array.FindIndex(mColumnas, Function(c) c.Campo = mColTotal)) = Format(mTotal, "#,##0.00")
            If y + AltoFila(g, anchos, totales, fTablaN) + 4 > limite AndAlso impresas > 0 Then
                e.HasMorePages = True
            Else
                g.DrawLine(Pens.Black, r.Left, y + 2, r.Right, y + 2)
                Fila(g, r.Left, y + 4, mColumnas, anchos, totales, fTablaN)
            End If
        Else
            e.HasMorePages = True
        End If
        Pie(g, r)
    End Sub

    ''' <summary>
    ''' The address book: one framed block a client, name and address on the left, phones, mail,
    ''' web and NIF on the right.
    ''' </summary>
    Private Sub ImprimirAgenda(ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.MarginBounds
        Dim y As Single = Cabecera(g, r, mTitulo)
        Dim lh As Single = fNormal.GetHeight(g)
        Dim alto As Single = 5 * lh + 10
        Dim mitad As Single = r.Width * 0.55!

        Do While mFila < mDatos.Rows.Count AndAlso y + alto <= r.Bottom - ALTO_PIE
            Dim c As DataRow = mDatos.Rows(mFila)
            g.DrawRectangle(Pens.Black, r.Left, y, r.Width, alto)
            Texto(g, c("Codigo") & "   " & c("Nombre"), fNegrita, r.Left + 5, y + 5, mitad - 10)
            Texto(g, ValString(c("Direccion")), fNormal, r.Left + 5, y + 5 + lh, mitad - 10)
            Texto(g, Trim(ValString(c("CodPostal")) & " " & ValString(c("Poblacion"))), fNormal, r.Left + 5, y + 5 + 2 * lh, mitad - 10)
            Texto(g, ValString(c("Provincia")), fNormal, r.Left + 5, y + 5 + 3 * lh, mitad - 10)
            Dim derecha() As String = {"Teléfono: " & ValString(c("Telefono1")), "Fax: " & ValString(c("Telefono2")),
                                       "E-mail: " & ValString(c("Email")), "Web: " & ValString(c("WWW")), "NIF: " & ValString(c("NIF"))}
            For i As Integer = 0 To derecha.Length - 1
                Texto(g, derecha(i), fNormal, r.Left + mitad, y + 5 + i * lh, r.Width - mitad - 5)
            Next
            y += alto + 6
            mFila += 1
        Loop
        e.HasMorePages = mFila < mDatos.Rows.Count
        Pie(g, r)
    End Sub

    ''' <summary>
    ''' Readies the note or invoice mDoc of mDatos for drawing: its printed lines (a note leaves
    ''' out the lines meant only for the invoice, Doc "F"; an invoice leaves out the text lines
    ''' meant only for the note, Doc "A"), its due dates, whether it is valued, and its VAT
    ''' breakdown and totals. With no mDatos it readies a blank form.
    ''' </summary>
    Private Sub EmpezarDocumento()
        Dim lineas As New List(Of DataRow)
        mFila = 0
        mVtos = New DataRow() {}
        mValorado = True
        If mDatos IsNot Nothing Then
            Dim cab As DataRow = mDatos.Rows(mDoc)
            Dim orden As String = If(mTipo = Impreso.Albaran, "LineaAlb", "LineaFra")
            For Each l As DataRow In mLineasTabla.Select(mClave & " = " & cab(mClave), orden)
                Dim doc As String = UCase(ValString(l("Doc")))
                If mTipo = Impreso.Albaran AndAlso doc = "F" Then Continue For
                If mTipo = Impreso.Factura AndAlso doc = "A" AndAlso ValString(l("Nombre")) = "TEXT" Then Continue For
                lineas.Add(l)
            Next
            If mTipo = Impreso.Albaran Then
                mValorado = Not IsDBNull(cab("ImpAlbValor")) AndAlso CBool(cab("ImpAlbValor"))
            Else
                mVtos = mVtosTabla.Select("Fra_Id = " & cab("Fra_Id"), "Vto")
            End If
        End If
        mLineas = lineas.ToArray
        DesgloseIva()
    End Sub

    ''' <summary>
    ''' The VAT breakdown of mLineas by rate, as the note and invoice windows work it out: each
    ''' line's amount and its VAT are rounded to cents, the surcharge is added only under
    ''' régimen 2 (recargo de equivalencia), and only rates in use get a row. Leaves the base in
    ''' mBase, VAT plus surcharge in mCuota and the total in mTotal.
    ''' </summary>
    Private Sub DesgloseIva()
        Dim regimen As Long = 0
        mIvas = New List(Of datIva)
        mBase = 0
        mCuota = 0
        mTotal = 0
        If mDatos IsNot Nothing Then regimen = ValCDbl(mDatos.Rows(mDoc)("RIva_Id"))
        For Each l As DataRow In mLineas
            Dim baseImp As Double = FormatNum(ValCDbl(l("Importe")), 2, True)
            If baseImp = 0 Then Continue For
            Dim i As Integer = mIvas.FindIndex(Function(iva) iva.Iva_Id = l("Iva_Id"))
            If i < 0 Then
                mIvas.Add(New datIva With {.Iva_Id = l("Iva_Id"), .Iva = ValCDbl(l("Iva")), .Rec = ValCDbl(l("Rec"))})
                i = mIvas.Count - 1
            End If
            Dim t As datIva = mIvas(i)
            Dim cuota As Double = FormatNum(baseImp * t.Iva / 100, 2, True)
            t.Base += baseImp
            t.cIva += cuota
            If regimen = 2 Then
                Dim recargo As Double = FormatNum(baseImp * t.Rec / 100, 2, True)
                t.cRec += recargo
                cuota += recargo
            End If
            mIvas(i) = t
            mBase += baseImp
            mCuota += cuota
            mTotal += FormatNum(baseImp + cuota, 2, True)
        Next
        mBase = FormatNum(mBase, 2, True)
        mCuota = FormatNum(mCuota, 2, True)
        mTotal = FormatNum(mTotal, 2, True)
    End Sub

    ''' <summary>
    ''' A note, an invoice or their blank forms: heading, client and number boxes, the lines, and
    ''' at the foot of the last page the printed remarks, payment, VAT breakdown and totals. Notes
    ''' of a client without ImpAlbValor show no prices or amounts. In an emission each document
    ''' starts on a new page with its own page numbers.
    ''' </summary>
    Private Sub ImprimirDocumento(ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.MarginBounds
        Dim cab As DataRow = Nothing
        Dim limite As Single = r.Bottom - ALTO_PIE
        Dim impresas As Integer = 0
        Dim columnas() As Columna

        If mDatos IsNot Nothing Then cab = mDatos.Rows(mDoc)
        If mValorado Then
            columnas = {Col("Codigo", "Código", 14), Col("Concepto", "Concepto", 40), Col("Unidades", "Unidades", 10, True),
                        Col("Precio", "Precio", 11, True), Col("Dto", "% Dto", 8, True), Col("Importe", "Importe", 12, True), Col("Iva", "% Iva", 8, True)}
        Else
            columnas = {Col("Codigo", "Código", 16), Col("Concepto", "Concepto", 68), Col("Unidades", "Unidades", 16, True)}
        End If
        Dim anchos() As Single = AnchosColumnas(columnas, r.Width)

        Dim y As Single = Cabecera(g, r, mTitulo)
        y = DatosDocumento(g, r, y, cab)
        y += Fila(g, r.Left, y, columnas, anchos, Titulos(columnas), fTablaN, True)

        ' The foot is measured by drawing it with everything clipped away.
        Dim estado As Drawing2D.GraphicsState = g.Save()
        g.SetClip(RectangleF.Empty)
        Dim altoPie As Single = Resumen(g, r, 0, cab)
        g.Restore(estado)

        If cab Is Nothing Then
            ' A blank form gets ruled lines to write on, with the columns marked, down to its foot.
            Dim y0 As Single = y
            Do While y + 44 <= limite - altoPie
                y += 22
                g.DrawLine(Pens.Silver, r.Left, y, r.Right, y)
            Loop
            Dim x As Single = r.Left
            For i As Integer = 0 To anchos.Length - 2
                x += anchos(i)
                g.DrawLine(Pens.Silver, x, y0, x, y)
            Next
        End If
        Do While mFila < mLineas.Length
            Dim l As DataRow = mLineas(mFila)
            Dim valores(columnas.Length - 1) As String
            valores(1) = ValString(l("Concepto"))
            ' Lines of the TEXT family show only their concept.
            If ValString(l("Nombre")) <> "TEXT" Then
                For i As Integer = 0 To columnas.Length - 1
                    If i <> 1 Then valores(i) = Valor(l, columnas(i).Campo)
                Next
            End If
            If y + AltoFila(g, anchos, valores, fTabla) > limite AndAlso impresas > 0 Then Exit Do
            y += Fila(g, r.Left, y, columnas, anchos, valores, fTabla)
            mFila += 1
            impresas += 1
        Loop

        Dim acabado As Boolean = mFila >= mLineas.Length AndAlso (y + altoPie <= limite OrElse impresas = 0)
        If acabado Then Resumen(g, r, limite - altoPie, cab)
        Pie(g, r)
        If Not acabado Then
            e.HasMorePages = True
        ElseIf mDatos IsNot Nothing AndAlso mDoc + 1 < mDatos.Rows.Count Then
            mDoc += 1
            mPagina = 0
            EmpezarDocumento()
            e.HasMorePages = True
        End If
    End Sub

    ''' <summary>
    ''' The client box and the number box of a note or invoice (empty on a blank form). Returns the
    ''' y below them.
    ''' </summary>
    Private Function DatosDocumento(ByVal g As Graphics, ByVal r As Rectangle, ByVal y As Single, ByVal cab As DataRow) As Single
        Dim lh As Single = fNormal.GetHeight(g)
        Dim alto As Single = 5 * lh + 16
        Dim ancho As Single = r.Width * 0.58!
        Dim x2 As Single = r.Left + r.Width * 0.62!
        Dim etiquetas() As String = {"Número:", "Fecha:", "Página:"}
        Dim datos() As String = {"", "", mPagina}

        Caja(g, r.Left, y, ancho, alto, "Cliente")
        Caja(g, x2, y, r.Right - x2, alto, "")
        If cab IsNot Nothing Then
            Dim lineas() As String = {cab("Codigo") & "   " & cab("Nombre"), ValString(cab("Direccion")),
                                      Trim(ValString(cab("CodPostal")) & " " & ValString(cab("Poblacion"))),
                                      ValString(cab("Provincia")), "NIF: " & ValString(cab("NIF"))}
            For i As Integer = 0 To lineas.Length - 1
                Texto(g, lineas(i), If(i = 0, fNegrita, fNormal), r.Left + 8, y + 12 + i * lh, ancho - 16)
            Next
            datos = {Format(cab("Numero"), "0000"), Format(cab("Fecha"), "dd/MM/yyyy"), mPagina}
            If mTipo = Impreso.Albaran AndAlso ValCDbl(cab("FraNum")) > 0 Then
                etiquetas = {"Número:", "Fecha:", "Página:", "Factura Nº:"}
                datos = {datos(0), datos(1), datos(2), cab("FraNum")}
            End If
        End If
        For i As Integer = 0 To etiquetas.Length - 1
            Texto(g, etiquetas(i), fNegrita, x2 + 8, y + 10 + i * (lh + 4), 80)
            Texto(g, datos(i), fNormal, x2 + 90, y + 10 + i * (lh + 4), r.Right - x2 - 98)
        Next
        Return y + alto + 10
    End Function

    ''' <summary>
    ''' The foot of a note or invoice at y: printed remarks, then for valued documents the payment
    ''' form (with due dates and bank on an invoice) on the left and the VAT breakdown and totals
    ''' on the right. A blank form gets empty boxes. Returns its height.
    ''' </summary>
    Private Function Resumen(ByVal g As Graphics, ByVal r As Rectangle, ByVal y As Single, ByVal cab As DataRow) As Single
        Dim y0 As Single = y
        Dim lh As Single = fNormal.GetHeight(g)
        Dim observ As String = ""

        If cab IsNot Nothing Then observ = ValString(cab(If(mTipo = Impreso.Albaran, "ObservAlbImpr", "ObservFraImpr")))
        If cab Is Nothing OrElse observ <> "" Then
            Dim alto As Single = Math.Max(g.MeasureString(observ, fNormal, r.Width - 16).Height, 2 * lh) + 16
            Caja(g, r.Left, y, r.Width, alto, "Observaciones")
            Texto(g, observ, fNormal, r.Left + 8, y + 12, r.Width - 16)
            y += alto + 6
        End If
        If Not mValorado Then Return y - y0

        ' Left: payment form, due dates and bank.
        Dim ancho As Single = r.Width * 0.46!
        Dim yi As Single = y
        Dim fp As String = ""
        If cab IsNot Nothing Then fp = ValString(cab("FPNombre"), 0, regFPdef.Nombre)
        yi += Texto(g, "Forma de pago: " & fp, fNegrita, r.Left, yi, ancho) + 4
        If mTipo = Impreso.Factura Then
            Dim colVtos() As Columna = {Col("Vto", "Vencimiento", 40), Col("Plazo", "Plazo", 25), Col("Importe", "Importe", 35, True)}
            Dim anchosVtos() As Single = AnchosColumnas(colVtos, ancho)
            yi += Fila(g, r.Left, yi, colVtos, anchosVtos, Titulos(colVtos), fTablaN, True)
            If cab Is Nothing Then
                For i As Integer = 1 To 3
                    yi += Fila(g, r.Left, yi, colVtos, anchosVtos, {"", "", ""}, fTabla)
                Next
            Else
                For Each v As DataRow In mVtos
                    yi += Fila(g, r.Left, yi, colVtos, anchosVtos, {Valor(v, "Vto"), Valor(v, "Plazo"), Valor(v, "Importe")}, fTabla)
                Next
                ' A client with an account pays by direct debit; otherwise the company's account
                ' is given for the transfer.
                If ValString(cab("IBAN")) <> "" Then
                    yi += Texto(g, "Domiciliación: " & ValString(cab("Banco")) & "  BIC: " & ValString(cab("BIC")) & "  IBAN: " & ValString(cab("IBAN")), fTabla, r.Left, yi + 4, ancho) + 4
                ElseIf regEmp.IBAN <> "" Then
                    yi += Texto(g, "Transferencia a: " & regEmp.Banco & "  BIC: " & regEmp.BIC & "  IBAN: " & regEmp.IBAN, fTabla, r.Left, yi + 4, ancho) + 4
                End If
            End If
        End If

        ' Right: VAT breakdown and totals.
        Dim xd As Single = r.Left + r.Width * 0.5!
        Dim anchoD As Single = r.Right - xd
        Dim yd As Single = y
        Dim colIva() As Columna = {Col("", "Base Imp.", 24, True), Col("", "% IVA", 15, True), Col("", "Cuota IVA", 22, True),
                                   Col("", "% Rec.", 15, True), Col("", "Cuota Rec.", 24, True)}
        Dim anchosIva() As Single = AnchosColumnas(colIva, anchoD)
        yd += Fila(g, xd, yd, colIva, anchosIva, Titulos(colIva), fTablaN, True)
        If cab Is Nothing Then
            For i As Integer = 1 To 3
                yd += Fila(g, xd, yd, colIva, anchosIva, {"", "", "", "", ""}, fTabla)
            Next
        Else
            For Each t As datIva In mIvas
                yd += Fila(g, xd, yd, colIva, anchosIva, {Format(t.Base, "#,##0.00"), Format(t.Iva, "#,##0.00"), Format(t.cIva, "#,##0.00"),
                                                          Format(t.Rec, "#,##0.00"), Format(t.cRec, "#,##0.00")}, fTabla)
            Next
        End If
        yd += 6
        Dim colTot() As Columna = {Col("", "Base Imponible", 33, True), Col("", "Cuota IVA y Rec.", 33, True), Col("", "TOTAL", 34, True)}
        Dim anchosTot() As Single = AnchosColumnas(colTot, anchoD)
        Dim totales() As String = {"", "", ""}
        If cab IsNot Nothing Then totales = {Format(mBase, "#,##0.00"), Format(mCuota, "#,##0.00"), Format(mTotal, "#,##0.00 €")}
        Dim yTot As Single = yd
        yd += Fila(g, xd, yd, colTot, anchosTot, Titulos(colTot), fTablaN, True)
        yd += Fila(g, xd, yd, colTot, anchosTot, totales, fNegrita)
        g.DrawRectangle(Pens.Black, xd, yTot, anchoD, yd - yTot)

        Return Math.Max(yi, yd) - y0
    End Function

    ''' <summary>
    ''' Receipts, three to a page under the heading, each laid out as the receipt panel of
    ''' frmFraRecibos (whose pixel positions are scaled to the page), with the amount in words.
    ''' </summary>
    Private Sub ImprimirRecibos(ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.MarginBounds
        Dim y As Single = Cabecera(g, r, mTitulo)
        Dim hueco As Single = 16
        Dim escala As Single = Math.Min(r.Width / 682.0!, (r.Bottom - ALTO_PIE - y - 2 * hueco) / (3 * 279.0!))
        Dim x As Single = r.Left + (r.Width - 682 * escala) / 2

        Dim impresos As Integer = 0

        ' A dashed line between receipts marks where to cut.
        Using corte As New Pen(Color.Gray)
            corte.DashStyle = Drawing2D.DashStyle.Dash
            Do While mFila < mDatos.Rows.Count AndAlso y + 279 * escala <= r.Bottom - ALTO_PIE + 1
                If impresos > 0 Then g.DrawLine(corte, r.Left, y - hueco / 2, r.Right, y - hueco / 2)
                Recibo(g, x, y, escala, mDatos.Rows(mFila))
                y += 279 * escala + hueco
                mFila += 1
                impresos += 1
            Loop
        End Using
        e.HasMorePages = mFila < mDatos.Rows.Count
        Pie(g, r)
    End Sub

    ''' <summary>
    ''' One receipt at (x, y) in the panel's 682 x 279 layout, scaled by escala.
    ''' </summary>
    Private Sub Recibo(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal escala As Single, ByVal rec As DataRow)
        Dim estado As Drawing2D.GraphicsState = g.Save()
        g.TranslateTransform(x, y)
        g.ScaleTransform(escala, escala)

        g.DrawRectangle(Pens.Black, 0, 0, 682, 279)
        g.DrawLine(Pens.Black, 0, 40, 682, 40)
        g.DrawLine(Pens.Black, 0, 80, 682, 80)
        g.DrawLine(Pens.Black, 240, 0, 240, 40)
        g.DrawLine(Pens.Black, 480, 0, 480, 40)
        g.DrawLine(Pens.Black, 340, 40, 340, 170)
        g.DrawLine(Pens.Black, 0, 170, 682, 170)
        g.DrawLine(Pens.Black, 300, 170, 300, 279)

        Dim rotulos(,) As Object = {{"Factura Numero", 4, 2}, {"Plazo", 135, 2}, {"Lugar", 244, 2}, {"Importe", 484, 2},
                                    {"Fecha de Libramiento", 4, 42}, {"Fecha de Vencimiento", 344, 42},
                                    {"Banco", 4, 90}, {"BIC", 4, 118}, {"IBAN", 4, 146}, {"Importe en letra", 344, 82},
                                    {"Librado", 4, 172}, {"Librador", 304, 172}}
        For i As Integer = 0 To rotulos.GetUpperBound(0)
            Texto(g, rotulos(i, 0), fPeque, rotulos(i, 1), rotulos(i, 2), 200)
        Next

        Dim importe As Double = FormatNum(ValCDbl(rec("Importe")), 2, True)
        Texto(g, ValString(rec("Numero")), fNegrita, 16, 18, 115)
        Texto(g, rec("NPlazo") & " de " & rec("TPlazo"), fNormal, 135, 18, 100)
        Texto(g, regEmp.Poblacion, fNormal, 257, 18, 220)
        Texto(g, Format(importe, "#,##0.00 €"), fEmpresa, 484, 14, 190, StringAlignment.Far)
        Texto(g, Valor(rec, "Fecha"), fNormal, 145, 58, 190)
        Texto(g, Valor(rec, "Vto"), fNormal, 472, 58, 200)
        Texto(g, ValString(rec("Banco")), fNormal, 104, 90, 230)
        Texto(g, ValString(rec("BIC")), fNormal, 104, 118, 230)
        Texto(g, ValString(rec("IBAN")), fNormal, 104, 146, 230)
        Texto(g, CNtoL(importe, 2, True, "euros", "céntimos"), fNormal, 350, 98, 326)

        Dim librado() As String = {"NIF: " & ValString(rec("NIF")), ValString(rec("CliNombre")), ValString(rec("Direccion")),
                                   Trim(ValString(rec("CodPostal")) & " " & ValString(rec("Poblacion")) & " " & ValString(rec("Provincia")))}
        Dim librador() As String = {"NIF: " & regEmp.NIF, regEmp.Nombre, regEmp.Direccion, Trim(regEmp.CodPostal & " " & regEmp.Poblacion)}
        For i As Integer = 0 To 3
            Texto(g, librado(i), fNormal, 16, 186 + i * 22, 280)
            Texto(g, librador(i), fNormal, 352, 186 + i * 22, 325)
        Next
        g.Restore(estado)
    End Sub

    ''' <summary>
    ''' The blank deposit slip and repair order: number and dates, then boxes with ruled lines for
    ''' the client, the article, the remarks (or the fault, the work and the parts) and the
    ''' signatures.
    ''' </summary>
    Private Sub ImprimirFormulario(ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.MarginBounds
        Dim y As Single = Cabecera(g, r, mTitulo)
        Dim orden As Boolean = (mPrintDoc = "Orden de Reparacion")
        Dim tercio As Single = r.Width / 3

        Caja(g, r.Left, y, tercio - 6, 40, "Número")
        Caja(g, r.Left + tercio, y, tercio - 6, 40, "Fecha de Entrada")
        Caja(g, r.Left + 2 * tercio, y, r.Width - 2 * tercio, 40, If(orden, "Fecha Prevista de Entrega", "Fecha de Recogida"))
        y += 50
        y += Recuadro(g, r, y, "Cliente", {"Nombre:", "Dirección:", "Población:", "Teléfono:", "NIF:"}, 0) + 10
        y += Recuadro(g, r, y, If(orden, "Aparato", "Artículo Depositado"), {"Descripción:", "Marca / Modelo:", "Nº de Serie:", "Estado / Accesorios:"}, 0) + 10
        If orden Then
            y += Recuadro(g, r, y, "Avería Descrita por el Cliente", {}, 3) + 10
            y += Recuadro(g, r, y, "Trabajo Realizado", {}, 3) + 10
            Dim columnas() As Columna = {Col("", "Materiales y Mano de Obra", 55), Col("", "Cantidad", 15, True), Col("", "Precio", 15, True), Col("", "Importe", 15, True)}
            Dim anchos() As Single = AnchosColumnas(columnas, r.Width)
            y += Fila(g, r.Left, y, columnas, anchos, Titulos(columnas), fTablaN, True)
            For i As Integer = 1 To 6
                y += Fila(g, r.Left, y, columnas, anchos, {"", "", "", ""}, fNormal) + 4
            Next
            y += Fila(g, r.Left, y, columnas, anchos, {"", "", "TOTAL", ""}, fNegrita) + 10
        Else
            y += Recuadro(g, r, y, "Observaciones", {}, 5) + 10
        End If
        Caja(g, r.Left, y, r.Width / 2 - 6, 80, "Firma del Cliente")
        Caja(g, r.Left + r.Width / 2, y, r.Width / 2, 80, If(orden, "Técnico", "Recibido por"))
        Pie(g, r)
    End Sub

    ''' <summary>
    ''' A box to be filled by hand: one ruled line for each label and lineas blank ruled lines.
    ''' Returns its height.
    ''' </summary>
    Private Function Recuadro(ByVal g As Graphics, ByVal r As Rectangle, ByVal y As Single, ByVal titulo As String, ByVal etiquetas() As String, ByVal lineas As Integer) As Single
        Dim renglon As Single = 24
        Dim alto As Single = 14 + (etiquetas.Length + lineas) * renglon + 6
        Dim yl As Single = y + 14
        Caja(g, r.Left, y, r.Width, alto, titulo)
        For i As Integer = 0 To etiquetas.Length + lineas - 1
            Dim x As Single = r.Left + 8
            If i < etiquetas.Length Then
                Texto(g, etiquetas(i), fNormal, x, yl + renglon - 16, 120)
                x += 125
            End If
            g.DrawLine(Pens.Silver, x, yl + renglon - 2, r.Right - 8, yl + renglon - 2)
            yl += renglon
        Next
        Return alto
    End Function

End Class
