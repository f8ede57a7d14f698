Imports System.IO
Imports Mono.Data.Sqlite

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

End Module
