''' <summary>
''' The start: the program's globals, Main (run from frmPlayer_Load) and UnloadApp (run when
''' frmPlayer closes).
''' </summary>
Public Module MainModule
    ''' <summary>
    ''' Created in Main; its Init loads the settings and starts BASS.
    ''' </summary>
    Public App As ApplicationClass
    Public AudioLibrary As AudioLibraryClass
    Public frmPlayerOBJ As frmPlayer
    Public frmAudioLibraryOBJ As frmAudioLibrary
    Public ClosingApplicationFlag As Boolean = False

    Public Sub Main()
        ' The ini and library entries are file paths, so their folders are used. The other entries
        ' are folders themselves, and folders that already exist are left as they are.
        For Each Folder As String In {IO.Path.GetDirectoryName(UTIL_GetAbsolutePath(My.Settings.IniPath)), IO.Path.GetDirectoryName(UTIL_GetAbsolutePath(My.Settings.LibraryPath)), My.Settings.DefaultProjectPath, My.Settings.DefaultProjectAudioPath, My.Settings.GlobalPresetsPath}
            My.Computer.FileSystem.CreateDirectory(UTIL_GetAbsolutePath(Folder))
        Next

        ' The library window comes first: LoadSettings reads its ListView1 columns.
        frmAudioLibraryOBJ = New frmAudioLibrary
        App = New ApplicationClass
        ' Init must run before SetScanDirs, which reads the LibraryScanFolders that LoadSettings
        ' fills in.
        App.Init()

        AudioLibrary = New AudioLibraryClass
        AudioLibrary.SetScanDirs(App.LibraryScanFolders)
        AudioLibrary.LoadFromFile(UTIL_GetAbsolutePath(My.Settings.LibraryPath))

        With App.AudioLibraryFormSettings
            ' Integer.MinValue is the default when no position was saved. Only Left is tested, and
            ' the four values are applied together.
            If .Left <> Integer.MinValue Then
                frmAudioLibraryOBJ.StartPosition = FormStartPosition.Manual
                frmAudioLibraryOBJ.SetBounds(.Left, .Top, .Width, .Height)
            End If
        End With
        If App.PlayerFormSettings.Left <> Integer.MinValue Then
            frmPlayerOBJ.Location = New Point(App.PlayerFormSettings.Left, App.PlayerFormSettings.Top)
        End If

        frmPlayerOBJ.Init()
        CreateNewProject()
        If App.AudioLibraryFormSettings.Visible Then frmAudioLibraryOBJ.Show()
    End Sub

    Public Sub UnloadApp()
        ' The scan is ended before the library is saved. App.Free comes last and, by default,
        ' saves the settings, reading the forms' positions and columns, before it releases BASS.
        frmAudioLibraryOBJ.EndScan()
        AudioLibrary.SaveToFile(UTIL_GetAbsolutePath(My.Settings.LibraryPath), App.ClearLibraryItems)
        App.Free()
    End Sub
End Module
