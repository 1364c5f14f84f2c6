Imports ICSharpCode.SharpZipLib.Zip

' Each test runs Form1 as the program does: shown so that its Load runs, then handed a drop.
' ApplicationData (XDG_CONFIG_HOME under Mono) and the working folder point at a new temporary folder.
Public Class InstallerTests
    Implements IDisposable

    ''' <summary>
    ''' Every path the tests touch sits under this random temporary folder, so Dispose can remove
    ''' all of it with one recursive delete.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly appdata As String = Path.Combine(root, "config")
    Private ReadOnly work As String = Path.Combine(root, "work")
    Private ReadOnly form As Form1

    ''' <summary>
    ''' The environment variable and working folder are set before Form1 is built, because Show runs
    ''' its Load, which writes into both places.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(work)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", appdata)
        Environment.CurrentDirectory = work
        form = New Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(root, True)
    End Sub

    Private Function Status() As String
        ' The label's text is the status the form shows; the tests read it to see which job the
        ' drop took.
        Return form.Controls("Label1").Text
    End Function

    Private Function Minecraft(ParamArray parts As String()) As String
        ' For example, Minecraft("saves", "World", "level.dat") gives
        ' appdata/.minecraft/saves/World/level.dat.
        Return Path.Combine(appdata, ".minecraft", Path.Combine(parts))
    End Function

    ' Zips one small text entry for each name and drops the zip on the form.
    Private Function Drop(fileName As String, ParamArray entries As String()) As String
        Dim zipPath As String = Path.Combine(root, fileName)
        ' Each entry's content is its own name in UTF-8. The Using block closes the zip before the
        ' drop so the form reads a finished file.
        Using zip As New ZipOutputStream(File.Create(zipPath))
            For Each entry In entries
                zip.PutNextEntry(New ZipEntry(entry))
                Dim data As Byte() = Text.Encoding.UTF8.GetBytes(entry)
                zip.Write(data, 0, data.Length)
            Next
        End Using
        DropFile(zipPath)
        Return zipPath
    End Function

    ' Drops a file on the form, closes any message box it brings up, and returns how many there were.
    Private Function DropFile(filePath As String) As Integer
        Dim boxes As Integer = 0
        ' A modal message box raised by the drop handler pumps its own message loop, so this timer
        ' still ticks every 100 ms. Each tick closes and counts every open form that is not the
        ' one under test.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        boxes += 1
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim files As New DataObject(DataFormats.FileDrop, New String() {filePath})
        ' The handler is called directly with a file-drop DataObject, with no real drag; key state
        ' and position are zero and Copy is both allowed and chosen.
        form.Form1_DragDrop(form, New DragEventArgs(files, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' Disposing the timer stops it, so it cannot close forms after this drop.
        closer.Dispose()
        Return boxes
    End Function

    <Fact>
    Public Sub StartMakesTexturePacksAndWritesTheZipLibrary()
        Assert.True(Directory.Exists(Minecraft("texturepacks")))
        Assert.Equal("Drag and Drop Here", Status())
        ' The form must write out a byte-for-byte copy of the SharpZipLib assembly these tests
        ' load.
        Dim package As String = GetType(ZipFile).Assembly.Location
        Assert.Equal(File.ReadAllBytes(package), File.ReadAllBytes(Path.Combine(work, "ICSharpCode.SharpZipLib.dll")))
    End Sub

    <Fact>
    Public Sub MapZipInstallsTheWorldIntoSaves()
        ' Only some files are expected in saves: level.dat, the .mca region file and session.dat
        ' land there, but readme.txt does not.
        Drop("map.zip", "World/level.dat", "World/region/r.0.0.mca", "World/session.dat", "World/readme.txt")
        Assert.True(File.Exists(Minecraft("saves", "World", "level.dat")))
        Assert.True(File.Exists(Minecraft("saves", "World", "region", "r.0.0.mca")))
        Assert.True(File.Exists(Minecraft("saves", "World", "session.dat")))
        Assert.False(File.Exists(Minecraft("saves", "World", "readme.txt")))
        Assert.Equal("Map Installed", Status())
        ' The form's scratch folder, appdata/test, must be gone once the install ends.
        Assert.False(Directory.Exists(Path.Combine(appdata, "test")))
    End Sub

    <Fact>
    Public Sub MapZipWithItsFilesAtTheRootTakesTheZipsName()
        ' With level.dat at the zip's root, the world folder takes the zip's name without ".zip",
        ' here "Island".
        Drop("Island.zip", "level.dat", "region/r.0.0.mca")
        Assert.True(File.Exists(Minecraft("saves", "Island", "level.dat")))
        Assert.True(File.Exists(Minecraft("saves", "Island", "region", "r.0.0.mca")))
        Assert.Equal("Map Installed", Status())
    End Sub

    <Fact>
    Public Sub TextureZipIsCopiedIntoTexturePacks()
        Dim zipPath As String = Drop("pack.zip", "terrain.png", "pack.png", "pack.txt")
        ' A texture pack is copied whole and byte-equal, not extracted.
        Assert.Equal(File.ReadAllBytes(zipPath), File.ReadAllBytes(Minecraft("texturepacks", "pack.zip")))
        Assert.Equal("Texture Installed", Status())
    End Sub

    <Fact>
    Public Sub TimerPutsThePromptBack()
        Drop("pack.zip", "terrain.png")
        ' This polls for up to 15 seconds, pumping messages so the form's own timer can tick; if
        ' the status never changes, the assertion below fails.
        Dim deadline As Date = Now.AddSeconds(15)
        Do While Status() = "Texture Installed" AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal("Drag and Drop Here", Status())
    End Sub

    ' The rules the jobs rest on.

    <Fact>
    Public Sub ZipWithDatAndPngIsAMap()
        ' A zip holding both a .dat and a .png counts as a map, so nothing goes to texturepacks
        ' and the .png is extracted with the world.
        Drop("both.zip", "World/level.dat", "World/icon.png")
        Assert.True(File.Exists(Minecraft("saves", "World", "icon.png")))
        Assert.False(File.Exists(Minecraft("texturepacks", "both.zip")))
        Assert.Equal("Map Installed", Status())
    End Sub

    <Fact>
    Public Sub ZipWithNeitherInstallsNothing()
        ' With neither kind of entry, nothing is installed and the status keeps its prompt.
        Drop("other.zip", "notes.txt")
        Assert.False(Directory.Exists(Minecraft("saves")))
        Assert.Empty(Directory.GetFiles(Minecraft("texturepacks")))
        Assert.False(Directory.Exists(Path.Combine(appdata, "test")))
        Assert.Equal("Drag and Drop Here", Status())
    End Sub

    <Fact>
    Public Sub BrokenZipShowsAMessageAndLeavesNoScratchFolder()
        Dim broken As String = Path.Combine(root, "broken.zip")
        ' A text file with a .zip name must raise exactly one message box and leave the prompt in
        ' place.
        File.WriteAllText(broken, "not a zip")
        Assert.Equal(1, DropFile(broken))
        Assert.Equal("Drag and Drop Here", Status())
        Assert.False(Directory.Exists(Path.Combine(appdata, "test")))
    End Sub

    <Fact>
    Public Sub EntryClimbingOutOfTheScratchFolderIsSkipped()
        ' From the scratch folder appdata/test, "../outside.txt" would resolve to
        ' appdata/outside.txt. That file must not appear, while the valid entry is still
        ' installed.
        Drop("climb.zip", "World/level.dat", "../outside.txt")
        Assert.False(File.Exists(Path.Combine(appdata, "outside.txt")))
        Assert.True(File.Exists(Minecraft("saves", "World", "level.dat")))
    End Sub
End Class
