' Main MDI window of the application. On load it maximizes itself, shows the about dialog and sets
' the VAT regime values. It then reads the database path from Config.dat and either opens the
' database or leaves only the tools menu usable. Each menu handler opens one form in one of three
' ways. Record forms open modally. Billing and report forms open as MDI children inside this
' window. Listings and blank documents go through the shared frmFraImpresos form, which is told
' what to print by a PrintDoc string. The paths and regime values are written to variables that
' are not declared in this class.
Imports System.IO
Public Class MDIFra
    ''' <summary>
    ''' The window is shown before ShowDialog so the about box appears over the maximized main
    ''' window. ShowDialog blocks, so the configuration check only starts after the user closes it.
    ''' </summary>
    Private Sub MDIFra_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Left = 0
        Me.Top = 0
        Me.WindowState = FormWindowState.Maximized
        Me.Show()
        frmFraAcercade.ShowDialog()

        ' The three regime identifiers get the fixed values 1, 2 and 3. The default record uses
        ' identifier 1, the same as regRIvaNormal, and the name Normal.
        regRIvaNormal = 1
        regRIvaREquiv = 2
        regRIvaExento = 3
        regRIvadef.RIva_Id = 1
        regRIvadef.Nombre = "Normal"

        Dim strMsg As String

        ' Config.dat is looked up in the process's current working directory, not in the
        ' executable's folder. Starting the program from another working directory makes the file
        ' appear missing.
        strDirectorio = My.Computer.FileSystem.CurrentDirectory
        strArchivoConfig = My.Computer.FileSystem.CombinePath(strDirectorio, "Config.dat")
        ' With no configuration file, every menu except Herramientas is disabled. This way the
        ' user can only reach the configuration dialog.
        If Not My.Computer.FileSystem.FileExists(strArchivoConfig) Then
            strMsg = "¡ ERROR !" & vbCrLf & vbCrLf & "No se encuentra el Archivo de Configuración Config.dat" & vbCrLf & vbCrLf
            strMsg += "Abra el Archivo de la Base de Datos desde el Menu Herramientas - Configurar Aplicación."
            MsgBox(strMsg)
            mnuFichas.Enabled = False
            mnuListados.Enabled = False
            mnuFact.Enabled = False
            mnuInformes.Enabled = False
            mnuDocumentos.Enabled = False
            mnuHerramientas.Enabled = True
        Else
            'Creamos el objeto que nos permitirá leer secuencialmente el archivo
            Dim strmbr As FileStream = New FileStream(strArchivoConfig, FileMode.Open, FileAccess.Read)
            Dim binReader As New BinaryReader(strmbr)
            ' A read failure, such as an empty or truncated file, is silently ignored. In that
            ' case strArchivo keeps whatever value it held before, and the existence check below
            ' decides what happens next.
            Try
                strArchivo = binReader.ReadString
            Catch ex As Exception
            End Try
            binReader.Close()
            strmbr.Close()
            binReader.Dispose()
            strmbr.Dispose()

            'Comprobamos que exista el archivo.
            If Not My.Computer.FileSystem.FileExists(strArchivo) Then
                strMsg = "¡ ERROR !" & vbCrLf & vbCrLf & "No se encuentra el Archivo de la Base de Datos" & vbCrLf & vbCrLf
                strMsg += "Abra el Archivo de la Base de Datos desde el Menu Herramientas - Configurar Aplicación."
                MsgBox(strMsg)
                mnuFichas.Enabled = False
                mnuListados.Enabled = False
                mnuFact.Enabled = False
                mnuInformes.Enabled = False
                mnuDocumentos.Enabled = False
                mnuHerramientas.Enabled = True
            Else
                ' Sacamos el directorio (RUTA) donde reside el Archivo
                Try
                    strDirArchivo = My.Computer.FileSystem.GetFileInfo(strArchivo).DirectoryName
                    strArchivoName = My.Computer.FileSystem.GetFileInfo(strArchivo).Name
                Catch ex As Exception
                    strDirArchivo = ""
                    strArchivoName = ""
                End Try
                ' AbrirBaseDatos is only reached when both Config.dat and the database file it
                ' names exist.
                AbrirBaseDatos()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Record forms open with ShowDialog, so the main window stays blocked until the form is
    ''' closed.
    ''' </summary>
    Private Sub mnuFichaEmpresas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichaEmpresas.Click
        frmFraFichaEmpresa.ShowDialog()
    End Sub

    Private Sub mnuFichasClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasClientes.Click
        frmFraFichaClientes.ShowDialog()
    End Sub

    Private Sub mnuFichasProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasProductos.Click
        frmFraFichaProductos.ShowDialog()
    End Sub


    Private Sub mnuFichasFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasFP.Click
        frmFraFichaFP.ShowDialog()
    End Sub

    Private Sub mnuFichasIVA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasIVA.Click
        frmFraFichaIVA.ShowDialog()
    End Sub

    Private Sub mnuFichasFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFichasFamilias.Click
        frmFraFichaFam.ShowDialog()
    End Sub


    ''' <summary>
    ''' Every listing uses the same default instance of frmFraImpresos. PrintDoc has to be assigned
    ''' before Show, because that string is the only thing telling the form which listing to
    ''' produce. The form is shown modeless.
    ''' </summary>
    Private Sub mnuListadosClientes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientes.Click
        frmFraImpresos.PrintDoc = "Clientes"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosClientesAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAlf.Click
        frmFraImpresos.PrintDoc = "Clientes Alf"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosClientesAgenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAgenda.Click
        frmFraImpresos.PrintDoc = "Clientes Agenda"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosClientesAgendaAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosClientesAgendaAlf.Click
        frmFraImpresos.PrintDoc = "Clientes Agenda Alf"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuListadosProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosProductos.Click
        frmFraImpresos.PrintDoc = "Productos"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosProductosAlf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosProductosAlf.Click
        frmFraImpresos.PrintDoc = "Productos Alf"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuListadosFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosFP.Click
        frmFraImpresos.PrintDoc = "FP"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosIva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosIva.Click
        frmFraImpresos.PrintDoc = "Iva"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuListadosFamilias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadosFamilias.Click
        frmFraImpresos.PrintDoc = "Familias"
        frmFraImpresos.Show()
    End Sub

    ''' <summary>
    ''' MdiParent is set before Show so the form opens inside this window instead of as a separate
    ''' top-level window.
    ''' </summary>
    Private Sub mnuFactAlbaranes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactAlbaranes.Click
        frmFraAlbaran.MdiParent = Me
        frmFraAlbaran.Show()
    End Sub

    Private Sub mnuFactFacturas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactFacturas.Click
        frmFraFactura.MdiParent = Me
        frmFraFactura.Show()
    End Sub

    Private Sub mnuFactFacturarAlbaranes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactFacturarAlbaranes.Click
        frmFraFacturarAlbaranes.MdiParent = Me
        frmFraFacturarAlbaranes.Show()
    End Sub

    ''' <summary>
    ''' Unlike the other billing entries, Campañas opens modally rather than as an MDI child.
    ''' </summary>
    Private Sub mnuFactCampañas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactCampañas.Click
        frmFraCampañas.ShowDialog()
    End Sub

    Private Sub mnuFactRecibos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFactRecibos.Click
        frmFraRecibos.MdiParent = Me
        frmFraRecibos.Show()
    End Sub

    ''' <summary>
    ''' Report and issuing forms follow the same MDI child pattern as the billing forms.
    ''' </summary>
    Private Sub mnuInfInformes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInfInformes.Click
        frmFraInformes.MdiParent = Me
        frmFraInformes.Show()
    End Sub

    Private Sub mnuInfEmiAlb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInfEmiAlb.Click
        frmFraEmiAlb.MdiParent = Me
        frmFraEmiAlb.Show()
    End Sub

    Private Sub mnuInfEmiFras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInfEmiFras.Click
        frmFraEmiFras.MdiParent = Me
        frmFraEmiFras.Show()
    End Sub

    ''' <summary>
    ''' Blank documents reuse the listing form, each with its own PrintDoc key, and must follow the
    ''' same set-then-show order.
    ''' </summary>
    Private Sub mnuDocResguardoDeposito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocResguardoDeposito.Click
        frmFraImpresos.PrintDoc = "Resguardo de Deposito"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuDocOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocOR.Click
        frmFraImpresos.PrintDoc = "Orden de Reparacion"
        frmFraImpresos.Show()
    End Sub
    Private Sub mnuDocPresupuesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocPresupuesto.Click
        frmFraImpresos.PrintDoc = "Presupuesto Blanco"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocAlbaran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocAlbaran.Click
        frmFraImpresos.PrintDoc = "Albaran Blanco"
        frmFraImpresos.Show()
    End Sub

    Private Sub mnuDocFactura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDocFactura.Click
        frmFraImpresos.PrintDoc = "Factura Blanca"
        frmFraImpresos.Show()
    End Sub

    ''' <summary>
    ''' Herramientas is enabled on every load path, so this dialog can always be reached to point
    ''' the program at a database file.
    ''' </summary>
    Private Sub mnuHerrConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHerrConfig.Click
        frmFraConfig.ShowDialog()
    End Sub

    ''' <summary>
    ''' This opens the same about dialog that is shown at startup.
    ''' </summary>
    Private Sub mnuSalirAcercaDe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirAcercaDe.Click
        frmFraAcercade.ShowDialog()
    End Sub

    ''' <summary>
    ''' Closing the MDI parent also closes any child forms open inside it.
    ''' </summary>
    Private Sub mnuSalirSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSalirSalir.Click
        Me.Close()
    End Sub
End Class
