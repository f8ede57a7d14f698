Imports System.IO
Imports Mono.Data.Sqlite
Imports Formas = WindowsApplication1.My.MyProject

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Una base de datos nueva, hecha con Facturas.sql, abierta por AbrirBaseDatos como la abre el
''' programa. Sql lee y escribe en ella sin pasar por el programa.
''' </summary>
Public Module BaseDePrueba

    Public Function Nueva() As String
        Dim archivo As String = Path.Combine(Path.GetTempPath(), "prueba" & Guid.NewGuid().ToString("N") & ".mdb")
        Using c As New SqliteConnection("Data Source=" & archivo & ";Version=3")
            c.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Facturas.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        modSyroRex.strArchivo = archivo
        modSyroRex.AbrirBaseDatos()
        Return archivo
    End Function

    Public Function Sql(ByVal consulta As String) As Object
        Using c As New SqliteConnection("Data Source=" & modSyroRex.strArchivo & ";Version=3")
            c.Open()
            Using cmd As New SqliteCommand(consulta, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' La ventana principal como la muestra el arranque, con un Config.dat que nombra la base de
    ''' prueba; si ya se ve, cierra sus ventanas hijas.
    ''' </summary>
    Public Sub Principal()
        If Formas.Forms.MDIFra.Visible Then
            For Each hija As Form In Formas.Forms.MDIFra.MdiChildren
                hija.Close()
            Next
            Return
        End If
        Dim dir As String = Path.Combine(Path.GetTempPath(), "principal" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "Config.dat")))
            w.Write(modSyroRex.strArchivo)
        End Using
        Directory.SetCurrentDirectory(dir)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub() If Formas.Forms.frmFraAcercade.Visible Then Formas.Forms.frmFraAcercade.Close()
        t.Start()
        Formas.Forms.MDIFra.Show()
        t.Stop()
    End Sub

    ''' <summary>
    ''' Un clic en un botón de barra: la barra avisa su ItemClicked, al que atienden las ventanas
    ''' (en Mono PerformClick no lo avisa).
    ''' </summary>
    Public Sub Pulsar(ByVal boton As ToolStripItem)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(boton.Owner, New Object() {New ToolStripItemClickedEventArgs(boton)})
    End Sub

    ''' <summary>Una tecla en el control, como la pulsa el usuario (KeyDown y, si hay carácter, KeyPress).</summary>
    Public Sub Tecla(ByVal control As Control, ByVal tecla As Keys, Optional ByVal caracter As Char = Nothing)
        Dim oculto As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(Control).GetMethod("OnKeyDown", oculto).Invoke(control, New Object() {New KeyEventArgs(tecla)})
        If caracter <> Nothing Then GetType(Control).GetMethod("OnKeyPress", oculto).Invoke(control, New Object() {New KeyPressEventArgs(caracter)})
        Application.DoEvents()
    End Sub

    ''' <summary>Un clic en un botón, aunque su pestaña no esté a la vista (PerformClick no hace nada entonces).</summary>
    Public Sub Pulsar(ByVal boton As Button)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(boton, New Object() {EventArgs.Empty})
    End Sub

End Module
