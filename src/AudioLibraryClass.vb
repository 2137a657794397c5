''' <summary>
''' Keeps an in-memory audio library keyed by file path, plus the folders to scan for wma, mp3 and
''' ogg files. ScanNewFiles first drops entries whose files are gone, then reads the tags of newly
''' found files, reporting progress through the three scan events and stopping early when
''' EndScanThread is set. SaveToFile and LoadFromFile move the list to and from a binary file laid
''' out as header, version, count and a record array, so both must keep the same layout.
''' </summary>
Public Class AudioLibraryClass

    ''' <summary>
    ''' Read back into a two-character buffer in LoadFromFile, so it must stay two characters long.
    ''' </summary>
    Private Const SaveFileVersion As String = "01" 'ver 1.60
    ''' <summary>
    ''' Written first; LoadFromFile reads exactly this many characters and compares them to
    ''' recognise a library file.
    ''' </summary>
    Private Const SaveFileHeader As String = "FileList" 'ver 1.60

    ''' <summary>
    ''' Holds AudioLibraryFileHolder items keyed by FilePath, which lets ScanNewFiles remove entries
    ''' by path; adding a path already present raises an error.
    ''' </summary>
    Public AudioFilesList As New Collection


    Public ScanDirs As New Collection
    ''' <summary>
    ''' Checked after each new file in ScanNewFiles so a scan can be cut short; nothing here resets
    ''' it.
    ''' </summary>
    Public EndScanThread As Boolean

    Public Sub New()

        Dim MyDocs As String
        MyDocs = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Me.ScanDirs.Add(MyDocs)

        ' Case-insensitive prefix test: with Documents at C:\Docs, a Music folder at C:\Docs\Music
        ' is not added as a second root, while C:\Music would be.
        If Left(LCase(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)), Len(MyDocs)) <> LCase(MyDocs) Then
            Me.ScanDirs.Add(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
        End If

    End Sub

    ''' <summary>
    ''' Puts a bar before each folder, so C:\A and C:\B give |C:\A|C:\B, and an empty list gives an
    ''' empty string.
    ''' </summary>
    Public Function GetScanDirsString() As String
        Dim ret As String = ""
        For Each ScanDir As String In Me.ScanDirs
            ret = ret & "|" & ScanDir
        Next

        Return ret
    End Function
    Public Sub SetScanDirs(ByVal wPaths As String)
        ' An empty string keeps the current folders; otherwise the list is replaced, and the empty
        ' piece before the leading bar is skipped.
        If wPaths <> "" Then
            Me.ScanDirs.Clear()
            Dim s() As String = Split(wPaths, "|")
            For Each ss As String In s
                If ss <> "" Then
                    Me.ScanDirs.Add(ss)
                End If
            Next
        End If
    End Sub

    Public Event StartNewFilesScan(ByVal FilesCount As Integer)
    Public Event UpdateFilesScan(ByVal CurFileCount As Integer)
    Public Event EndFilesScan()
    Public Sub ScanNewFiles()

        'Remove the files deleted or moved from the library
        Dim RemoveFiles As New Collection
        ' Missing paths are gathered first and removed in a second pass by key.
        For Each MyMusic As AudioLibraryFileHolder In Me.AudioFilesList
            If My.Computer.FileSystem.FileExists(MyMusic.FilePath) = False Then
                RemoveFiles.Add(MyMusic.FilePath)
            End If
        Next

        ' Removal by key works because every entry is added with its FilePath as key.
        For Each cKey As String In RemoveFiles
            Me.AudioFilesList.Remove(cKey)
        Next


        'Scan for new audios... Start by scanning all files in all directories
        Dim FoundFiles As Collection

        Dim NewFiles As New Collection

        Dim CanAdd As Boolean
        For Each Path As String In Me.ScanDirs
            FoundFiles = Util_ScanForAudioFiles(Path)
            For Each file As String In FoundFiles
                CanAdd = True
                For Each MyMusic As AudioLibraryFileHolder In Me.AudioFilesList
                    ' Case-insensitive, so a file already listed under different casing is not
                    ' added again.
                    If LCase(file) = LCase(MyMusic.FilePath) Then
                        CanAdd = False
                        Exit For
                    End If
                Next
                ' A file found again through an overlapping or nested scan folder is listed once.
                If CanAdd = True AndAlso Not NewFiles.Contains(file) Then NewFiles.Add(file, file)
            Next
        Next



        If NewFiles.Count > 0 Then
            RaiseEvent StartNewFilesScan(NewFiles.Count)
            Dim CurFileCount As Integer = 0
            For Each FilePath As String In NewFiles
                ' Genre is not copied from the tags, and DefaultProjectName starts empty.
                Dim fi As New TagReaderClass(FilePath)
                Dim Audio As New AudioLibraryFileHolder
                With Audio
                    .Album = fi.Album
                    .Artist = fi.Artist
                    .Comment = fi.Comment
                    .Composer = fi.Composer
                    .Copyright = fi.Copyright
                    .DefaultProjectName = ""
                    .FilePath = FilePath
                    .Title = fi.Title
                    .TrackNumber = fi.TrackNumber
                    .Year = fi.Year
                End With
                Me.AudioFilesList.Add(Audio, FilePath)
                CurFileCount += 1
                RaiseEvent UpdateFilesScan(CurFileCount)
                ' A stop request ends the loop after the current file is stored, and EndFilesScan
                ' is still raised.
                If Me.EndScanThread = True Then Exit For
            Next
            RaiseEvent EndFilesScan()
        End If
    End Sub

    ''' <summary>
    ''' Runs one search per pattern and appends the results in pattern order without keys.
    ''' </summary>
    Private Function Util_ScanForAudioFiles(ByVal Path As String) As Collection
        Dim g As New Util_GetFilesClass
        Dim AllowedFiles() As String = {"*.wma", "*.mp3", "*.ogg"}
        Dim i As Integer
        Dim res As New Collection
        For i = 0 To AllowedFiles.Length - 1
            g.GetFiles(Path, AllowedFiles(i))
            For Each file As String In g.FilesResult
                res.Add(file)
            Next
        Next
        Return res
    End Function

    ''' <summary>
    ''' With ClearList set, an empty list is written, leaving a file whose count is zero.
    ''' </summary>
    Public Sub SaveToFile(ByVal FilePath As String, ByVal ClearList As Boolean)


        Dim list As Collection
        If ClearList = True Then
            list = New Collection
        Else
            list = Me.AudioFilesList
        End If

        ' ''saving the size at beggining
        Dim FileNum As Integer = FreeFile()
        Dim j As Integer
        Dim FileCount As Integer
        Dim Sfile() As AudioLibraryModule.AudioLibraryFile_Struct

        ' The upper bound equals the count, so the array has one extra empty slot; LoadFromFile
        ' sizes its array the same way, so the record block it reads matches the one written here.
        ReDim Sfile(list.Count)

        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '	Je je saist pas pour quel raisson que je fais sa, mais moi 
        '   j'ai essayer dans plusieurs exemples et sa ca marche pas 
        '   donc ... eh eh pas touche ....

        FileOpen(FileNum, FilePath, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite, -1)

        FilePut(FileNum, SaveFileHeader, -1, False)
        FilePut(FileNum, SaveFileVersion, -1, False)

        FileCount = list.Count

        FilePut(FileNum, FileCount)

        j = 0
        For Each ZeFile As AudioLibraryFileHolder In list
            Sfile(j).Album = ZeFile.Album
            Sfile(j).Artist = ZeFile.Artist
            Sfile(j).Comment = ZeFile.Comment
            Sfile(j).Composer = ZeFile.Composer
            Sfile(j).Copyright = ZeFile.Copyright
            Sfile(j).DefaultProjectName = ZeFile.DefaultProjectName
            Sfile(j).FilePath = ZeFile.FilePath
            Sfile(j).Title = ZeFile.Title
            Sfile(j).TrackNumber = ZeFile.TrackNumber
            Sfile(j).Year = ZeFile.Year
            j += 1
        Next
        FilePut(FileNum, Sfile, -1, False, False)

        FileClose(FileNum)

    End Sub
    ''' <summary>
    ''' Returns True only when the header and version match and every record is added; a foreign or
    ''' other-version file returns False with the list unchanged.
    ''' </summary>
    Public Function LoadFromFile(ByVal FilePath As String) As Boolean

        Dim i As Integer
        Dim FileCount As Integer
        Dim FileNum As Integer = FreeFile()
        Dim Sfile() As AudioLibraryModule.AudioLibraryFile_Struct

        '-------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------
        '	Je je saist pas pour quel raisson que je fais sa, mais moi 
        '   j'ai essayer dans plusieurs exemples et sa ca marche pas 
        '   donc ... eh eh pas touche ....

        On Error GoTo ReadingFailed
        FileOpen(FileNum, FilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, -1)

        Dim size As String = Space(Len(SaveFileHeader))
        FileGet(FileNum, size, -1, False)

        If size = SaveFileHeader Then
            Dim version As String = "--"
            FileGet(FileNum, version, -1, False)
            If version = SaveFileVersion Then
                'version 1.6

                FileGet(FileNum, FileCount)

                ' Same bound as in SaveToFile; only the first FileCount slots are copied, and the
                ' extra last one is ignored.
                ReDim Sfile(FileCount)

                FileGet(FileNum, Sfile, -1, False, False)

                Dim ZeFile As AudioLibraryFileHolder
                For i = 0 To FileCount - 1
                    ZeFile = New AudioLibraryFileHolder
                    With ZeFile
                        .Album = Sfile(i).Album
                        .Artist = Sfile(i).Artist
                        .Comment = Sfile(i).Comment
                        .Composer = Sfile(i).Composer
                        .Copyright = Sfile(i).Copyright
                        .DefaultProjectName = Sfile(i).DefaultProjectName
                        .FilePath = Sfile(i).FilePath
                        .Title = Sfile(i).Title
                        .TrackNumber = Sfile(i).TrackNumber
                        .Year = Sfile(i).Year
                    End With
                    ' Entries are appended to the current list; a path already present makes Add
                    ' fail and jumps to ReadingFailed.
                    Me.AudioFilesList.Add(ZeFile, ZeFile.FilePath)

                Next

                LoadFromFile = True
            End If
        End If

        FileClose(FileNum)

        Exit Function

' Any error, including a short or damaged file, closes the file, empties the whole list (including
' entries present before the call) and returns False.
ReadingFailed:
        On Error Resume Next
        FileClose(FileNum)
        Me.AudioFilesList.Clear()

    End Function

End Class
