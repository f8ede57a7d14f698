' Lets the user pick the Access .mdb database the program works on, save that choice, and copy the
' database to a new file. On load, the saved path is read back from the binary config file. It is
' discarded if that file no longer exists. The open button changes the shared path and directory
' variables, and Accept writes them back to the config file. If a path is set, Accept then opens
' the database and enables the main window's menus. The copy button reads the same variables, so
' it always copies whichever file is currently selected.
Imports System.IO

Public Class frmFraConfig
    Dim tiplblArchivo As ToolTip
    Dim strMsg As String

    '---------------------------------------------------------------------------
    Private Sub frmFraConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Cargar Datos de Configuración
        If Not My.Computer.FileSystem.FileExists(strArchivoConfig) Then
            strArchivo = ""
        Else
            ' The config file holds a single length-prefixed string, written by BinaryWriter.Write
            ' in btnAceptar_Click, which ReadString reads back.
            Dim f As New FileStream(strArchivoConfig, FileMode.Open, FileAccess.Read)
            Dim r As New BinaryReader(f)

            ' If the read fails, strArchivo keeps whatever value it already had; the existence
            ' check below still filters it.
            Try
                'Leer el Nombre del Archivo mdb
                strArchivo = r.ReadString
            Catch ex As Exception
            End Try

            r.Close()
            f.Close()

            ' A saved path whose file was moved or deleted is treated as no selection, and so is
            ' an empty string.
            If Not My.Computer.FileSystem.FileExists(strArchivo) Then
                strArchivo = ""
            End If
        End If

        ' GetFileInfo throws on an empty path, so with no file selected the directory ends up as
        ' "".
        Try
            strDirArchivo = My.Computer.FileSystem.GetFileInfo(strArchivo).DirectoryName
        Catch ex As Exception
            strDirArchivo = ""
        End Try

        lblArchivo.Text = strArchivo
        txtArchivoCopia.Text = ""

        tiplblArchivo = New ToolTip()
        tiplblArchivo.SetToolTip(lblArchivo, strArchivo)

    End Sub
    '---------------------------------------------------------------------------
    Private Sub btnAbrirArchivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrirArchivo.Click

        Dim fd As New System.Windows.Forms.OpenFileDialog

        With fd
            .FileName = ""
            .DefaultExt = ".mdb"
            .AddExtension = True
            .Filter = "Access (*.mdb)|*.mdb|Todos (*.*)|*.*"
            ' Starts the dialog in the selected database's folder, falling back to strDirectorio
            ' when no database is selected.
            If strDirArchivo <> "" Then
                .InitialDirectory = strDirArchivo
            Else
                .InitialDirectory = strDirectorio
            End If

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                lblArchivo.Text = .FileName
                strArchivo = .FileName

                tiplblArchivo.SetToolTip(lblArchivo, strArchivo)

                Try
                    strDirArchivo = My.Computer.FileSystem.GetFileInfo(strArchivo).DirectoryName
                    strArchivoName = My.Computer.FileSystem.GetFileInfo(strArchivo).Name
                Catch ex As Exception
                    strDirArchivo = ""
                    strArchivoName = ""
                End Try
            End If
        End With

    End Sub
    '--------------------------------------------------------------------
    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ' Guardar Configuracion
        Try
            ' FileMode.Create replaces any previous config, so only the latest path is kept, even
            ' when that path is "".
            Using f As New FileStream(strArchivoConfig, FileMode.Create), w As New BinaryWriter(f)

                'Guardar el Nombre del Archivo mdb
                w.Write(strArchivo)

            End Using
        Catch ex As Exception
            ' After a save error the form still continues below and closes, so the selection
            ' applies for this session only.
            MsgBox("Se ha producido un Error al Guardar el Archivo")
        End Try

        ' The menus stay disabled until a database path is set.
        If strArchivo <> "" Then
            AbrirBaseDatos()

            My.Forms.MDIFra.mnuFichas.Enabled = True
            My.Forms.MDIFra.mnuListados.Enabled = True
            My.Forms.MDIFra.mnuFact.Enabled = True
            My.Forms.MDIFra.mnuInformes.Enabled = True
            My.Forms.MDIFra.mnuDocumentos.Enabled = True
            My.Forms.MDIFra.mnuHerramientas.Enabled = True
        End If

        Me.Close()

    End Sub
    '--------------------------------------------------------------------
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Salir sin Guardar la Configuracion
        Me.Close()
    End Sub
    '--------------------------------------------------------------------
    Private Sub btnHacerCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHacerCopia.Click

        If Trim(txtArchivoCopia.Text) = "" Then
            MsgBox("Error : Debe introducir un nombre de Archivo Nuevo", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If

        ' The check is case-sensitive, so "copia.MDB" becomes "copia.MDB.mdb".
        If Not txtArchivoCopia.Text.EndsWith(".mdb") Then
            txtArchivoCopia.Text = txtArchivoCopia.Text & ".mdb"
        End If

        Try
            Dim strNuevoArchivo As String

            ' The copy always goes into the current database's folder; any folder typed into the
            ' text box is combined with that path.
            strNuevoArchivo = My.Computer.FileSystem.CombinePath(strDirArchivo, txtArchivoCopia.Text)

            strMsg = "Desea hacer una copia del archivo :" & vbCrLf
            strMsg = strMsg & strArchivo & vbCrLf & vbCrLf
            strMsg = strMsg & "en el archivo :" & vbCrLf
            strMsg = strMsg & strNuevoArchivo & vbCrLf & vbCrLf
            strMsg = strMsg & "Si el archivo ya existe, se sobreescribirá."

            If MsgBox(strMsg, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
                ' The third argument is True, so an existing target file is overwritten, as the
                ' confirmation message warns.
                My.Computer.FileSystem.CopyFile(strArchivo, strNuevoArchivo, True)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "")
            ' Clearing the name on error makes the user type it again before retrying.
            txtArchivoCopia.Text = ""
        End Try

    End Sub
    '--------------------------------------------------------------------

End Class
