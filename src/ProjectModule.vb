' Creates, loads and saves the one current project held in the shared Project field, and points
' the player form at whichever instance is current. Each project's recordings live in a sibling
' folder named after the project file. Loading points the voice file list at that folder, and
' saving under a new name copies the recordings there before the project's paths are switched.
' GetDefaultProjectName picks a project file name not yet present in the default project folder.
Imports System
Imports System.IO

Module ProjectModule
    Public Const ProjectsExtension As String = ".jsing project"
    Public Const ProjectsExtensionOPEN As String = ".jsing*"

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new instance moves the module's event handlers
    ''' to it.
    ''' </summary>
    Public WithEvents Project As ProjectClass
    Public MainVolume As Integer = 100

    Public Sub CreateNewProject()
        Project = New ProjectClass
        frmPlayerOBJ.ProjectEvents = Project
        Project.MusicFile = ""
        ' Until the first save, recordings of a new project go to the default audio folder;
        ' SaveProject later moves them next to the project file.
        Project.WorkPath = UTIL_GetAbsolutePath(My.Settings.DefaultProjectAudioPath)

        frmPlayerOBJ.ComboEQPreset.Items.Clear()
        Dim FXList As Collection = Project.VoiceFX.EQ.GetFXPresetsList
        For Each FXPresetName As String In FXList
            frmPlayerOBJ.ComboEQPreset.Items.Add(FXPresetName)
        Next

        frmPlayerOBJ.ComboMusicEQ.Items.Clear()
        FXList = Project.MusicFX.EQ.GetFXPresetsList
        For Each FXPresetName As String In FXList
            frmPlayerOBJ.ComboMusicEQ.Items.Add(FXPresetName)
        Next

        frmPlayerOBJ.VoiceFX_UpdateControls()
        frmPlayerOBJ.MusicFX_UpdateControls()
        frmPlayerOBJ.UpdateUndoRedo()
        frmPlayerOBJ.HScrollBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Parses into a separate instance, so a failed LoadFromXML returns False and leaves the
    ''' current Project untouched. A missing recording folder only shows a warning and still returns
    ''' True.
    ''' </summary>
    Public Function LoadProject(ByVal FileName As String) As Boolean
        Dim NewProject As New ProjectClass
        Dim RecDirLock As String

        If NewProject.LoadFromXML(FileName) Then
            NewProject.WorkPath = GetAudioPathFromFilename(FileName)

            Project = NewProject
            frmPlayerOBJ.ProjectEvents = Project

            frmPlayerOBJ.VoiceFX_UpdateControls()
            frmPlayerOBJ.MusicFX_UpdateControls()

            Project.MusicFile = Project.MusicFile() 'Workaround

            RecDirLock = GetAudioPathFromFilename(FileName)

            If Dir(RecDirLock, FileAttribute.Directory) = "" Then
                MsgBox("Recording folder for the project not found", MsgBoxStyle.Exclamation)
            Else
                Project.VoiceFileList.UpdateFilesPath(RecDirLock)
            End If

            Project.RemoveUnusedFiles()
            frmPlayerOBJ.UpdateUndoRedo()
            frmPlayerOBJ.HScrollBar1.Value = 0
            ' Both flags are cleared last, so the loading steps above don't leave the project
            ' marked as changed.
            Project.FileChanged = False
            Project.NewRecordingAdded = False

            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveProject(ByVal Filename As String) As Boolean
        Dim OldProjectFilename As String
        Dim Copier As util_SafeFileMoveClass
        Dim SrcDir, DestDir As String

        ' The old name is kept so it can be compared with the new one after SaveToXML, to decide
        ' whether the recordings must follow the project.
        OldProjectFilename = Project.ProjectFilename

        If Project.SaveToXML(Filename) Then
            If Filename <> OldProjectFilename Then
                'Project saved with a different filename
                'we must check the audio files copy

                Copier = New util_SafeFileMoveClass
                SrcDir = Project.WorkPath
                DestDir = GetAudioPathFromFilename(Filename)

                If Dir(DestDir, FileAttribute.Directory) = "" Then
                    'Directory does not exist, we create it
                    Try
                        MkDir(DestDir)
                    Catch ex As Exception
                        Return False
                    End Try
                End If

                ' On the first save of a new project, the copied files are deleted from the
                ' default work path, which turns the copy into a move. On a Save As of an existing
                ' project, the originals stay with the old project.
                Dim bCopy As Boolean = True
                If Project.ProjectFilename = "" Then
                    'this is a new project that was saved for the first time
                    bCopy = False
                End If

                'Copy the files
                Dim FName As String
                For Each VFile As VoiceFileClass In Project.VoiceFileList.GetFileCollection
                    FName = System.IO.Path.GetFileName(VFile.Filename)
                    ' The first failed copy returns False before the project's filename and paths
                    ' are updated, even though the XML has already been written.
                    If Not Copier.CopyFile(SrcDir & "\" & FName, DestDir & "\" & FName) Then
                        Return False
                    End If
                Next

                If Not bCopy Then
                    Copier.DeleteSourceFiles()
                End If
            End If

            ' This point is reached only if all copies succeeded, or if the name didn't change.
            Project.ProjectFilename = Filename
            Project.WorkPath = GetAudioPathFromFilename(Filename)
            Project.VoiceFileList.UpdateFilesPath(Project.WorkPath)
            Project.NewRecordingAdded = False
            Project.FileChanged = False
            Return True
        Else
            Return False
            'Handle error in calling procedure
        End If
    End Function

    'returns the path where files are saved as string
    Private Function GetAudioPathFromFilename(ByVal filename As String) As String
        ' For example, "C:\Songs\Demo.jsing project" gives "C:\Songs\Demo - Audio".
        Return System.IO.Path.GetDirectoryName(filename) & "\" & System.IO.Path.GetFileNameWithoutExtension(filename) & " - Audio"
    End Function

    Private Sub Project_MusicFileChanged() Handles Project.MusicFileChanged

    End Sub

    ''' <summary>
    ''' For the music file "song.mp3" this tries "song.jsing project" in the default project folder,
    ''' then "song(1).jsing project" up to "song(1000).jsing project". If all of these exist, it
    ''' returns an empty string, because each taken candidate is cleared before the loop moves on.
    ''' </summary>
    Public Function GetDefaultProjectName(ByVal MusicFile As String) As String
        Dim MFN As String = System.IO.Path.GetFileNameWithoutExtension(MusicFile)
        Dim mFilename As String = Util.UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & MFN & ProjectModule.ProjectsExtension

        If Dir(mFilename, FileAttribute.Normal) <> "" Then
            'dir already exist
            For i As Integer = 1 To 1000
                mFilename = Util.UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & MFN & "(" & i & ")" & ProjectsExtension
                If Dir(mFilename, FileAttribute.Normal) = "" Then Exit For
                mFilename = ""
            Next
        End If
        Return mFilename
    End Function

End Module
