''' <summary>The music library: scan, keep between runs, the window's place, and opening a song.</summary>
Public Class LibraryTests

    ''' <summary>
    ''' Titles are sorted so the asserts do not depend on the list's order.
    ''' </summary>
    Private Shared Function ListedTitles() As String()
        Return frmAudioLibraryOBJ.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>
    ''' ScanNewFiles is called again every 0.2 s while events are pumped, until the list shows Count
    ''' songs or 30 s pass; on timeout the caller's assert reports the wrong list.
    ''' </summary>
    Private Shared Sub ScanAndWait(ByVal Count As Integer)
        Dim Until As Date = Now.AddSeconds(30)
        frmAudioLibraryOBJ.ScanNewFiles()
        Do
            TestProgram.Pump(0.2)
            frmAudioLibraryOBJ.ScanNewFiles()
        Loop Until frmAudioLibraryOBJ.ListView1.Items.Count = Count Or Now > Until
    End Sub

    <Fact>
    Public Sub Scan_ListsTheFoldersSongsWithTitles_AndDropsADeletedOne()
        TestProgram.Start()
        Dim Folder As String = TestProgram.Media & "/scan"
        IO.Directory.CreateDirectory(Folder)
        TestProgram.MakeSong("scan/one.mp3", 1, Title:="First Song", Artist:="A")
        Dim Second As String = TestProgram.MakeSong("scan/two.mp3", 1, Title:="Second Song", Artist:="B")
        ' Each scan folder is preceded by "|" in the string SetScanDirs takes.
        AudioLibrary.SetScanDirs("|" & Folder)
        ' Emptying the list leaves the scanned folder's songs as the only entries.
        AudioLibrary.AudioFilesList.Clear()
        frmAudioLibraryOBJ.Show()
        frmAudioLibraryOBJ.RefreshList()

        ScanAndWait(2)
        ' The titles listed are the tags ffmpeg wrote, not the file names.
        Assert.Equal({"First Song", "Second Song"}, ListedTitles())

        IO.File.Delete(Second)
        ScanAndWait(1)
        Assert.Equal({"First Song"}, ListedTitles())

        ' A song in a folder that is listed and also inside another listed folder is added once.
        IO.Directory.CreateDirectory(Folder & "/inner")
        TestProgram.MakeSong("scan/inner/three.mp3", 1)
        Dim Nested As New AudioLibraryClass
        ' The folder and its own "inner" folder are both listed, so three.mp3 is reachable twice.
        Nested.SetScanDirs("|" & Folder & "|" & Folder & "/inner")
        Nested.ScanNewFiles()
        ' two.mp3 is gone, leaving one.mp3 and three.mp3; a count of 2 rules out three.mp3 being
        ' added twice.
        Assert.Equal(2, Nested.AudioFilesList.Count)
    End Sub

    <Fact>
    Public Sub LibraryFile_KeepsTheEntries_AndClearListWritesAnEmptyLibrary()
        Dim Library As New AudioLibraryClass
        Dim Song As New AudioLibraryFileHolder With {.FilePath = "/music/a.mp3", .Title = "A title", .Artist = "An artist", .DefaultProjectName = "a.jsing project"}
        ' Entries are keyed by file path, which is how the loaded entry is looked up below.
        Library.AudioFilesList.Add(Song, Song.FilePath)
        Dim FileName As String = TestProgram.Media & "/library.dat"
        ' False keeps the entries; the same call with True later writes a library with none.
        Library.SaveToFile(FileName, False)

        Dim Loaded As New AudioLibraryClass
        Assert.True(Loaded.LoadFromFile(FileName))
        Dim Entry As AudioLibraryFileHolder = Loaded.AudioFilesList("/music/a.mp3")
        Assert.Equal("A title", Entry.Title)
        Assert.Equal("An artist", Entry.Artist)
        Assert.Equal("a.jsing project", Entry.DefaultProjectName)
        ' The loaded entry has no album or year; its path still stands under File.
        TestProgram.Start()
        AudioLibrary.AudioFilesList.Clear()
        AudioLibrary.AudioFilesList.Add(Entry, Entry.FilePath)
        frmAudioLibraryOBJ.RefreshList()
        Assert.Equal(Entry.FilePath, frmAudioLibraryOBJ.ListView1.Items(0).SubItems(frmAudioLibraryOBJ.ColumnFile.Index).Text)

        Library.SaveToFile(FileName, True)
        Dim Cleared As New AudioLibraryClass
        Assert.True(Cleared.LoadFromFile(FileName))
        ' An empty library file still loads successfully, with a count of 0.
        Assert.Equal(0, Cleared.AudioFilesList.Count)
    End Sub

    <Fact>
    Public Sub LibraryWindow_ComesBackWhereItWasMovedAndResized_AndOnlyHidesOnClose()
        TestProgram.Start()
        frmAudioLibraryOBJ.Show()
        ' Pumping after SetBounds lets the window take its new place before it is closed.
        frmAudioLibraryOBJ.SetBounds(120, 90, 500, 320)
        TestProgram.Pump(0.3)
        frmAudioLibraryOBJ.Close()
        ' Close only hides the library window; it is shown again so that it is visible when the
        ' program next closes.
        Assert.False(frmAudioLibraryOBJ.IsDisposed)
        Assert.False(frmAudioLibraryOBJ.Visible)
        frmAudioLibraryOBJ.Show()
        TestProgram.Pump(0.3)

        ' Start closes the running program and opens a new one, which must bring the window back
        ' visible at 120, 90, 500 by 320.
        TestProgram.Start()
        Assert.True(frmAudioLibraryOBJ.Visible)
        Assert.Equal(New Drawing.Rectangle(120, 90, 500, 320), frmAudioLibraryOBJ.Bounds)
    End Sub

    <Fact>
    Public Sub OpeningALibrarySong_RecordingAndClosing_SavesItsDefaultProject_WhichOpensNextTime()
        TestProgram.Start()
        Dim Song As String = TestProgram.MakeSong("default.mp3", 3, Title:="Default", Artist:="C")
        ' An empty DefaultProjectName marks a song that has no project yet.
        AudioLibrary.AudioFilesList.Add(New AudioLibraryFileHolder With {.FilePath = Song, .Title = "Default", .DefaultProjectName = ""}, Song)
        frmPlayerOBJ.OpenLibrarySong(Song)
        Assert.Equal(Song, Project.MusicFile)
        ' The name is taken before recording, so the test knows where the project must appear.
        Dim ProjectName As String = GetDefaultProjectName(Song)

        frmPlayerOBJ.BtnRec.PerformClick()
        TestProgram.Pump(1.2)
        frmPlayerOBJ.BtnStop.PerformClick()
        TestProgram.Close()
        Assert.True(IO.File.Exists(ProjectName))
        ' A numbered take that the project does not list is left over; Open deletes it.
        Dim LeftOver As String = ProjectName.Replace(ProjectsExtension, " - Audio/99.wma")
        IO.File.WriteAllBytes(LeftOver, {0})

        TestProgram.Start()
        Dim Entry As AudioLibraryFileHolder = AudioLibrary.AudioFilesList(Song)
        ' The library entry keeps only the project's file name, not its folder.
        Assert.Equal(IO.Path.GetFileName(ProjectName), Entry.DefaultProjectName)
        frmPlayerOBJ.OpenLibrarySong(Song)
        Assert.Equal(ProjectName, Project.ProjectFilename)
        ' Exactly the one recorded take is listed, and its file exists.
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        Assert.True(IO.File.Exists(Project.VoiceFileList.GetFileCollection(1).Filename))
        Assert.False(IO.File.Exists(LeftOver))
    End Sub
End Class
