Imports System.IO

''' <summary>
''' Abrir la base de datos: AbrirBaseDatos siembra las filas por defecto, y Configurar Aplicación
''' guarda el Config.dat que lee el arranque.
''' </summary>
Public Class BaseDatosTests

    <Fact>
    Public Sub AbrirBaseDatosSiembraUnaVezYCargaLosRegistros()
        BaseDePrueba.Nueva()
        modSyroRex.AbrirBaseDatos()
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Empresa"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Iva WHERE Nombre = 'Exento'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM FP WHERE Nombre = 'Contado'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Familias WHERE Nombre = 'TEXT'"))
        Assert.Equal(1L, BaseDePrueba.Sql("SELECT count(*) FROM Productos WHERE Nombre = 'TEXTO'"))
        Assert.Equal("Empresa Ejemplo", modSyroRex.regEmp.Nombre)
        Assert.Equal("Exento", modSyroRex.regIvadef.Nombre)
        Assert.Equal("Contado", modSyroRex.regFPdef.Nombre)
        Assert.Equal("TEXT", modSyroRex.regFamdef.Nombre)
        Assert.Equal("TEXTO", modSyroRex.regProddef.Nombre)
    End Sub

    <Fact>
    Public Sub AceptarGuardaElConfigDatQueLeeElArranque()
        Dim archivo As String = BaseDePrueba.Nueva()
        modSyroRex.strArchivoConfig = Path.Combine(Path.GetTempPath(), "Config" & Guid.NewGuid().ToString("N") & ".dat")
        Dim f As New frmFraConfig()
        f.Show()
        modSyroRex.strArchivo = archivo         ' lo que deja elegido Abrir Archivo
        f.btnAceptar.PerformClick()
        Using r As New BinaryReader(File.OpenRead(modSyroRex.strArchivoConfig))
            Assert.Equal(archivo, r.ReadString())
        End Using
        Assert.True(Global.WindowsApplication1.My.MyProject.Forms.MDIFra.mnuFichas.Enabled)
    End Sub

End Class
