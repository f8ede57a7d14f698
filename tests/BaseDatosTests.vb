Imports System.IO

''' <summary>
''' Abrir la base de datos: AbrirBaseDatos siembra las filas por defecto, y Configurar Aplicación
''' guarda el Config.dat que lee el arranque.
''' </summary>
Public Class BaseDatosTests

    <Fact>
    Public Sub AbrirBaseDatosSiembraUnaVezYCargaLosRegistros()
        ' Nueva already builds the database and runs AbrirBaseDatos once, so this second open,
        ' still finding one row of each default, shows the seeding is not repeated.
        BaseDePrueba.Nueva()
        modSyroRex.AbrirBaseDatos()
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Empresa"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Iva WHERE Nombre = 'Exento'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM FP WHERE Nombre = 'Contado'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Familias WHERE Nombre = 'TEXT'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Productos WHERE Nombre = 'TEXTO'"))
        ' The defaults are checked both in the tables and in the module's reg fields, which
        ' AbrirBaseDatos fills from those same rows.
        Assert.Equal("Empresa Ejemplo", modSyroRex.regEmp.Nombre)
        Assert.Equal("Exento", modSyroRex.regIvadef.Nombre)
        Assert.Equal("Contado", modSyroRex.regFPdef.Nombre)
        Assert.Equal("TEXT", modSyroRex.regFamdef.Nombre)
        Assert.Equal("TEXTO", modSyroRex.regProddef.Nombre)
    End Sub

    <Fact>
    Public Sub AceptarGuardaElConfigDatQueLeeElArranque()
        Dim archivo As String = BaseDePrueba.Nueva()
        ' A unique temporary name keeps this Config.dat apart from other tests.
        modSyroRex.strArchivoConfig = Path.Combine(Path.GetTempPath(), "Config" & Guid.NewGuid().ToString("N") & ".dat")
        Dim f As New frmFraConfig()
        f.Show()
        modSyroRex.strArchivo = archivo         ' lo que deja elegido Abrir Archivo
        f.btnAceptar.PerformClick()
        ' Config.dat begins with the database path as a length-prefixed BinaryWriter string, which
        ' ReadString reads back.
        Using r As New BinaryReader(File.OpenRead(modSyroRex.strArchivoConfig))
            Assert.Equal(archivo, r.ReadString())
        End Using
        ' Accepting a database also enables the Fichas menu of the main window.
        Assert.True(Global.WindowsApplication1.My.MyProject.Forms.MDIFra.mnuFichas.Enabled)
    End Sub

    <Fact>
    Public Sub UnConfigDatQueOtroSoloDejaLeerSeLeeAlArrancarYAlConfigurar()
        Dim archivo As String = BaseDePrueba.Nueva()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "config" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        modSyroRex.strArchivoConfig = Path.Combine(dir, "Config.dat")
        Using w As New BinaryWriter(File.Create(modSyroRex.strArchivoConfig))
            w.Write(archivo)
        End Using
        ' Startup is expected to find Config.dat in the current directory, as
        ' BaseDePrueba.Principal also arranges.
        Directory.SetCurrentDirectory(dir)
        ' Otro lo tiene abierto y solo deja leerlo, como a un Config.dat de solo lectura.
        Using lector As New FileStream(modSyroRex.strArchivoConfig, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim f As New frmFraConfig()
            f.Show()
            ' The stream above only shares reading, so the path shown means the form opened
            ' Config.dat for reading only.
            Assert.Equal(archivo, f.lblArchivo.Text)
            f.Close()
            ' Clearing the path makes the last assertion depend on startup reading it from
            ' Config.dat.
            modSyroRex.strArchivo = ""
            ' The timer closes the About window if startup shows it, checking every 50 ms so
            ' m.Show is not held up.
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub() If Global.WindowsApplication1.My.MyProject.Forms.frmFraAcercade.Visible Then Global.WindowsApplication1.My.MyProject.Forms.frmFraAcercade.Close()
            t.Start()
            Dim m As New MDIFra()
            m.Show()
            t.Stop()
            Assert.Equal(archivo, modSyroRex.strArchivo)
            m.Close()
        End Using
    End Sub

End Class
