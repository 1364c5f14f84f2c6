' Installs a dropped zip into folders under the roaming application-data directory, either as a
' saved world or as a texture pack. On load the form makes sure the texture-pack folder and the
' zip library file exist. A drop unpacks the archive into a scratch folder and checks which kinds
' of files it holds. It then copies world folders into saves, or copies the untouched zip into
' texturepacks. A status label reports the result and a timer restores the prompt.
Imports ICSharpCode.SharpZipLib
Imports System.IO
Public Class Form1
    Dim appdata As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim textPath As String = appdata + "\.minecraft\texturepacks\"
    ''' <summary>
    ''' Scratch folder that ExtractArchive fills and the drop handler deletes when done; the path is
    ''' fixed, so every drop reuses it.
    ''' </summary>
    Dim testPath As String = appdata + "\test\"
    Dim mapsPath As String = appdata + "\.minecraft\saves\"
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AllowDrop = True
        If Not My.Computer.FileSystem.DirectoryExists(textPath) Then My.Computer.FileSystem.CreateDirectory(textPath)
        Label1.Text = "Drag and Drop Here"
        ' Writes the library out of the program's embedded resources when no file of that name is
        ' in the current directory.
        If Not My.Computer.FileSystem.FileExists(Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll") Then
            ResourcesExtract.SaveToDisk("ICSharpCode.SharpZipLib.dll", Environment.CurrentDirectory & "\ICSharpCode.SharpZipLib.dll")
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Only file drops get the copy effect; other data keeps the default effect, so no drop is
    ''' accepted.
    ''' </summary>
    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Public Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        ' These strings act as flags: "0" at first, "2" once any .dat file is found and "1" once
        ' any .png is found. The comparisons below are string comparisons, so "2" against "1"
        ' picks the map when both kinds are present, "0" against "1" picks the pack, and "0"
        ' against "0" does nothing.
        Dim inmap As String = 0
        Dim inpack As String = 0
        Dim filestest As String() = e.Data.GetData(DataFormats.FileDrop)
        ' Only the first dropped file is used.
        If Path.GetExtension(filestest(0)).ToLower() = ".zip" Then
            Dim zipPath As String = filestest(0)

            Try
            ExtractArchive(zipPath, testPath)
            For Each map In My.Computer.FileSystem.GetFiles _
                        (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*.dat")
                inmap = 2
            Next

            For Each texture In My.Computer.FileSystem.GetFiles _
                        (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*.png")
                inpack = 1
            Next

            If inmap > inpack Then
                ' Before a world is copied, text files, .DS_Store files and __MACOSX folders are
                ' deleted from the scratch folder so they are not carried into saves.
                For Each txt In My.Computer.FileSystem.GetFiles _
                            (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*.txt")
                    My.Computer.FileSystem.DeleteFile(txt)
                Next

                For Each DS_ In My.Computer.FileSystem.GetFiles _
                            (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*.DS_Store")
                    My.Computer.FileSystem.DeleteFile(DS_)
                Next

                For Each MAC In My.Computer.FileSystem.GetDirectories _
                            (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*__MACOSX")
                    My.Computer.FileSystem.DeleteDirectory(MAC, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Next

                ' Each level.dat found marks one world, so a zip with several worlds copies each
                ' in turn, and existing files are overwritten.
                For Each map In My.Computer.FileSystem.GetFiles _
                            (testPath, FileIO.SearchOption.SearchAllSubDirectories, "*level.dat")
                    Dim level As New FileInfo(map)

                    ' CopyDirectory copies the contents of the source, so taking the parent keeps
                    ' the world folder's own name: test\World\level.dat ends up as saves\World. A world
                    ' whose files sit at the root of the zip has no folder, so it takes the zip's name.
                    If level.Directory.Parent.FullName = appdata Then
                        My.Computer.FileSystem.CopyDirectory(level.DirectoryName, mapsPath + Path.GetFileNameWithoutExtension(zipPath), True)
                    Else
                        My.Computer.FileSystem.CopyDirectory(level.Directory.Parent.FullName, mapsPath, True)
                    End If
                Next

                Label1.Text = "Map Installed"
                ' Starts the timer that later restores the prompt.
                time.Enabled = True

            ElseIf inpack > inmap Then
                ' A texture pack is installed as the original zip under its own file name; the
                ' extracted files only served to detect what the archive holds.
                My.Computer.FileSystem.CopyFile(filestest(0), textPath + My.Computer.FileSystem.GetName(filestest(0)), True)
                Label1.Text = "Texture Installed"
                time.Enabled = True
            End If
            Catch ex As Exception
                ' Any failure in extracting or copying is reported here.
                MsgBox(ex.Message)
            Finally
                ' The scratch folder is removed after either branch, also when neither matched or a step failed.
                If My.Computer.FileSystem.DirectoryExists(testPath) Then My.Computer.FileSystem.DeleteDirectory(testPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End Try
        Else
            MsgBox("Please use zip files only.")
        End If
    End Sub

    Private Sub ExtractArchive(ByVal zipPath As String, ByVal targetDir As String)
        ' The full path ends in one separator, so the prefix check below cannot match a sibling
        ' such as test2.
        Dim baseDir As String = System.IO.Path.GetFullPath(targetDir)
        If Not baseDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then baseDir &= System.IO.Path.DirectorySeparatorChar
        Dim zf As New ICSharpCode.SharpZipLib.Zip.ZipFile(zipPath)
        Try
            For Each entry As ICSharpCode.SharpZipLib.Zip.ZipEntry In zf
                ' Leading slashes are trimmed so Combine does not treat the entry as rooted.
                ' GetFullPath then resolves any .. parts, and an entry that lands outside baseDir
                ' is skipped.
                Dim target As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseDir, entry.Name.TrimStart("/"c, "\"c)))
                If Not target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then Continue For
                If entry.IsDirectory Then
                    Directory.CreateDirectory(target)
                ElseIf entry.IsFile Then
                    ' Parent folders are created here because their directory entries may be
                    ' absent or come later in the archive; FileMode.Create overwrites a file
                    ' already at that path.
                    Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target))
                    Using input As Stream = zf.GetInputStream(entry)
                        Using output As New FileStream(target, FileMode.Create)
                            input.CopyTo(output)
                        End Using
                    End Using
                End If
            Next
        Finally
            ' The archive is closed even when an entry fails, so the zip file is released before
            ' the caller reports the error.
            zf.Close()
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: resets the prompt after an install and disables itself.
    ''' </summary>
    Private Sub time_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles time.Tick
        Label1.Text = "Drag and Drop Here"
        time.Enabled = False
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        ' Hands the address to the shell, which opens it with the default handler.
        Process.Start("http://www.obralix.com")
    End Sub
End Class
