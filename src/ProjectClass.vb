''' <summary>
''' Holds one recording project: a music backing file, a list of recorded voice takes, levels, voice
''' gain and two effect collections, and drives a PUSHPlayerClass for playback and recording. Most
''' setters store a value and then forward it to Player, so the stored copies survive when
''' LoadFromXML or ResetPlayerOBJ builds a new player. RecordStart and RecordStop bracket one take,
''' naming its file from AudioFileCounter and pushing a snapshot of the take list onto the undo
''' stack. The class also renders the mix offline to WMA, saves and loads its settings as XML, and
''' deletes take files that nothing refers to.
''' </summary>
Public Class ProjectClass

    Public AudioLibrarySettings As New Project_AudioLibrarySettingsClass

    Private wMusicFile As String = ""
    Private wVoiceFileList As New VoiceFilesListClass
    Private MusicLength As Double
    Private Recorder As RecorderClassV2
    Private RecStartTime As Double
    Private IsRecording As Boolean = False
    Private wMusicLevel As Integer = 100
    Private wVoiceLevel As Integer = 100
    Private wMainLevel As Integer = 100
    Public Event MusicFileChanged()
    Public Event VoiceFileListChanged()
    Public Event UndoRedo_Action()
    Public Event UndoUpdated()
    Public Event VoiceFXChanged()
    Public CancelExport As Boolean

    Private wLastSoloChecked As SoloChannelPar_ENUM = SoloChannelPar_ENUM.None

    ''' <summary>
    ''' Non-generic stacks of whole voice-list objects; Undo and Redo move the current list from one
    ''' stack to the other.
    ''' </summary>
    Private UndoList As New Stack
    Private RedoList As New Stack
    Private wVoiceGainDB As Integer
    ' PropertyGain.
    Public Property VoiceGainDB()
        Set(ByVal Value)
            wVoiceGainDB = Value
            ' The player attaches a gain DSP for any nonzero value and removes it for 0.
            Player.VoiceGain_dB = wVoiceGainDB
        End Set
        Get
            Return wVoiceGainDB
        End Get
    End Property

    Public FileChanged As Boolean = False
    Public NewRecordingAdded As Boolean = False

    Public VoiceFX As New FXCollectionClass
    Public MusicFX As New FXCollectionClass

    Public Function GetVoiceRMS() As Integer

        Dim LevelRight As Integer
        Dim LevelLeft As Integer

        ' While recording, the level is the recorder's input, taking the louder channel: left 40
        ' and right 55 give 55. Otherwise it is the player's averaged playback level.
        If IsRecording = True Then
            Recorder.GetRMS(LevelLeft, LevelRight)
            If LevelLeft > LevelRight Then Return LevelLeft
            Return LevelRight
        End If

        Return Player.GetVoiceRMS
    End Function

    Public Function GetMusicRMS() As Integer
        Return Player.GetMusicRMS
    End Function

    ' PropertyMasterVolume
    Public Property MainLevel() As Integer
        Set(ByVal Value As Integer)
            wMainLevel = Value
            ' Percent to volume on the global mixer, so 80 gives 0.8.
            BASSMain.BASS_ChannelSetAttribute(Player.BassMixHandle, BASS_ATTRIB_VOL, (wMainLevel / 100))
        End Set
        Get
            Return wMainLevel
        End Get
    End Property

    Public Property MusicLevel() As Integer
        Set(ByVal Value As Integer)
            ' SoloChannel restores this stored level after a solo, so it is kept even while the
            ' player's own level is 0.
            wMusicLevel = Value
            Player.LevelMusic = Value
        End Set
        Get
            Return wMusicLevel
        End Get
    End Property

    Public Property VoiceLevel() As Integer
        Set(ByVal Value As Integer)
            wVoiceLevel = Value
            Player.LevelVoice = Value
        End Set
        Get
            Return wVoiceLevel
        End Get
    End Property


    Public Enum SoloChannelPar_ENUM
        Voice
        Music
        None
    End Enum

    Public Sub SoloChannel(ByVal wChannel As SoloChannelPar_ENUM)
        ' Remembered so ResetPlayerOBJ can apply the same solo to a new player.
        wLastSoloChecked = wChannel
        Select Case wChannel
            ' A solo only zeroes the other channel in the player; wMusicLevel and wVoiceLevel stay
            ' unchanged, so None brings both back.
            Case SoloChannelPar_ENUM.Voice
                Player.LevelMusic = 0
                Player.LevelVoice = wVoiceLevel
            Case SoloChannelPar_ENUM.Music
                Player.LevelMusic = wMusicLevel
                Player.LevelVoice = 0
            Case SoloChannelPar_ENUM.None
                Player.LevelVoice = wVoiceLevel
                Player.LevelMusic = wMusicLevel
        End Select
    End Sub

    ' Property Get and Let for MusicFile 
    Public Property MusicFile() As String
        Get
            Return wMusicFile
        End Get
        Set(ByVal Value As String)
            ' Set new MusicFile value
            MusicLength = UTIL_GetAudioFileLength(Value)
            ' The player's MusicFilePlayer setter frees the previous player's stream and loads the
            ' file into the music mixer; the level is set next, and listeners are told last.
            Player.MusicFilePlayer = New MusicFilePlayerClass(Value)
            Player.MusicFilePlayer.Level = wMusicLevel
            wMusicFile = Value
            RaiseEvent MusicFileChanged()
        End Set

    End Property


    ' Property Get and Let for VoiceFileList 
    Public Property VoiceFileList() As VoiceFilesListClass
        Get
            Return wVoiceFileList
        End Get
        Set(ByVal Value As VoiceFilesListClass)
            wVoiceFileList = Value
            ' The project and the player hold the same list object, so playback sees the project's
            ' takes, and Undo and Redo switch both at once.
            Player.wVoiceFileList = wVoiceFileList
        End Set

    End Property

    Public Player As PUSHPlayerClass

    Public WorkPath As String
    Public ProjectFilename As String
    Public AudioFileCounter As Integer = 0


    Public Sub New()
        ' Built with the empty music path and empty list, then given the same FX collection
        ' objects the project holds, so later FX edits reach the player.
        Player = New PUSHPlayerClass(wMusicFile, wVoiceFileList)
        Player.VoiceFX = VoiceFX

        VoiceFX.EQ.EQType = FXEQClass.EQTypeEnum.Voice

        Player.MusicFX = MusicFX

        MusicFX.EQ.EQType = FXEQClass.EQTypeEnum.Music
        MusicFX.EQ.Enabled = True
        MusicFX.EQ.sPresetName = MusicFX.EQ.EmptyPresetName

        MusicFX.VoiceReduction.Enabled = True

        ' The master volume starts from ProjectModule.MainVolume rather than the 100 in
        ' wMainLevel.
        MainLevel = ProjectModule.MainVolume
    End Sub


    Public Function GetAudioLength() As Double
        ' Takes the longer of music and voice; music of 180 s and takes ending at 200 s give 200.
        If MusicLength > VoiceFileList.GetLength Then Return MusicLength
        Return VoiceFileList.GetLength
    End Function


    Public Function RecordStart(ByVal StartTime As Double) As Boolean
        ' Exit Function here returns False, the default for a Boolean function.
        If IsRecording = True Then Exit Function 'return failed if already recording

        ' The take file is named from AudioFileCounter, so counter 3 writes 3.wma in WorkPath;
        ' RecordStop adds that same path to the list and then moves the counter to 4.
        Recorder = New RecorderClassV2(WorkPath & "\" & AudioFileCounter & ".wma", App.AudioSettings.DeviceFreq, 2, App.AudioSettings.RecDeviceN)
        RecStartTime = StartTime
        ' While recording, only the music is played back; RecordStop, or a failed recorder start,
        ' turns voice playback back on.
        Player.PlayVoiceFiles = False
        Player.InitPlayback()
        Player.Seek(StartTime)

        ' Playback is set up and sought before the recorder is checked, so a failed init leaves
        ' the player prepared but not playing and returns False.
        If Recorder.InitRecording() = False Then Player.PlayVoiceFiles = True : Exit Function

        Player.Play()
        Recorder.Start()
        IsRecording = True
        Return True
    End Function

    Public ReadOnly Property RecordInitErrorMsg() As String
        Get
            ' Nothing until a recording has been attempted.
            If Recorder Is Nothing Then Return Nothing
            Return Recorder.GetInitError
        End Get
    End Property

    Public Sub RecordStop()
        'Stop recording
        Recorder.Stop()
        Player.Stop()

        'add current status to undo list; a new take ends what could be redone
        UndoList.Push(VoiceFileList.GetCloneObj)
        RedoList.Clear()
        RaiseEvent UndoUpdated()

        'add recorded audio file to project audio files list
        wVoiceFileList.AddRecording(WorkPath & "\" & AudioFileCounter & ".wma", RecStartTime, -1)

        ' The counter moves only after the path was added, so the next take gets a new file name.
        AudioFileCounter += 1
        IsRecording = False
        FileChanged = True
        NewRecordingAdded = True
        Player.PlayVoiceFiles = True
        RaiseEvent VoiceFileListChanged()
    End Sub

    Public Sub Test_AddVoiceFile(ByVal Filename As String, ByVal StartTime As Double)
        ' Adds a take without an undo snapshot or a counter change.
        wVoiceFileList.AddRecording(Filename, StartTime, -1)
        RaiseEvent VoiceFileListChanged()
    End Sub

    Public Sub Undo()
        If UndoList.Count > 0 Then
            ' The current list object itself goes onto the redo stack, and the popped one becomes
            ' current through the VoiceFileList setter, which also hands it to the player.
            RedoList.Push(VoiceFileList)
            VoiceFileList = UndoList.Pop
            RaiseEvent UndoRedo_Action()
        End If
    End Sub

    Public Sub Redo()
        If RedoList.Count > 0 Then
            ' Mirrors Undo. A new recording clears RedoList.
            UndoList.Push(VoiceFileList)
            VoiceFileList = RedoList.Pop
            RaiseEvent UndoRedo_Action()
        End If
    End Sub

    Public ReadOnly Property UndoCount() As Integer
        Get
            Return UndoList.Count
        End Get
    End Property

    Public ReadOnly Property RedoCount() As Integer
        Get
            Return RedoList.Count
        End Get
    End Property

    ''' <summary>
    ''' Renders the project offline through a mixer tree of its own: music into a mixer with
    ''' MusicFX, voice takes into a mixer with the gain DSP and VoiceFX, and both into a master
    ''' mixer read block by block into the WMA encoder. Returns False only when the encoder cannot
    ''' be opened.
    ''' </summary>
    Public Function ExportToWMA(ByVal FileName As String, Optional ByVal BitRate As Integer = 128000) As Boolean

        Dim hWMAEnc As Integer
        Dim Buffer As Integer = 100000 'size of processing block

        Dim BufferPtr As IntPtr

        Dim MusicHandle As Integer
        Dim MusicMixHandle As Integer
        Dim MusicTotalBytes As Integer = 0

        Dim VoiceMixHandle As Integer
        Dim VoiceFilePlayer As New VoiceFilePUSHPlayer

        Dim MasterMixHandle As Integer

        Dim ReadBytes As Integer


        hWMAEnc = BASSWMA.BASS_WMA_EncodeOpenFile(44100, 2, 0, BitRate, FileName)
        If hWMAEnc = 0 Then
            Return False
        End If

        ' open music file and create mixer for it 
        MusicHandle = 0

        ' begin - Music channel
        If wMusicFile <> "" Then
            ' With no music file, or one that fails to open, MusicTotalBytes stays 0 and only the
            ' voice side decides when the loop ends.
            MusicHandle = BASSMain.BASS_StreamCreateFileEX(0, wMusicFile, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)
            If MusicHandle <> 0 Then
                MusicMixHandle = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)
                BASSmix.BASS_Mixer_StreamAddChannel(MusicMixHandle, MusicHandle, 0)

                MusicFX.StreamApplyFX(MusicMixHandle)

                MusicTotalBytes = BASSMain.BASS_ChannelGetLength(MusicHandle, 0)
            End If
        End If
        ' end - Music channel

        ' begin - Voice channel
        VoiceMixHandle = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)
        ' Unlike the player, the gain DSP is attached here even at 0 dB, with the factor scaled by
        ' 10000.
        BASSMain.BASS_ChannelSetDSP(VoiceMixHandle, get_GainDSP_memaddress(), CInt(Get_Factor_from_dB(wVoiceGainDB) * 10000), 0)
        BASSmix.BASS_Mixer_StreamAddChannel(VoiceMixHandle, VoiceFilePlayer.OutStream, 0)
        VoiceFX.StreamApplyFX(VoiceMixHandle)
        ' end - Voice channel

        ' begin - master (top level mixer)
        BASSMain.BASS_ChannelSetAttribute(MusicMixHandle, BASS_ATTRIB_VOL, wMusicLevel / 100)
        BASSMain.BASS_ChannelSetAttribute(VoiceMixHandle, BASS_ATTRIB_VOL, wVoiceLevel / 100)
        MasterMixHandle = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)
        BASSmix.BASS_Mixer_StreamAddChannel(MasterMixHandle, MusicMixHandle, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(MasterMixHandle, VoiceMixHandle, 0)
        ' end - master 

        VoiceFilePlayer.Init(wVoiceFileList, Buffer)
        VoiceFilePlayer.Seek(0)
        ReadBytes = 0

        BufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Buffer + 10)

        ' Cleared at the start so a cancel left over from an earlier export does not stop this
        ' one.
        Me.CancelExport = False
        ' Runs while the voice player still has data or the music is not yet covered. ReadBytes
        ' grows by the full block each pass, so 10,000,000 music bytes in 100000-byte blocks take
        ' at least 100 passes. DoEvents lets other code set CancelExport while the loop runs.
        Do While (VoiceFilePlayer.Push Or ReadBytes < MusicTotalBytes) And Me.CancelExport = False
            BASSMain.BASS_ChannelGetData(MasterMixHandle, BufferPtr, Buffer)
            BASSWMA.BASS_WMA_EncodeWrite(hWMAEnc, BufferPtr, Buffer)
            System.Windows.Forms.Application.DoEvents()
            ReadBytes += Buffer
        Loop

        System.Runtime.InteropServices.Marshal.FreeHGlobal(BufferPtr)

        ' The streams and the encoder are released after the loop whether it finished or was
        ' cancelled; the encoder is closed last.
        VoiceFilePlayer.Stop()
        BASSMain.BASS_StreamFree(VoiceFilePlayer.OutStream)
        BASSMain.BASS_StreamFree(MusicHandle)
        BASSMain.BASS_StreamFree(MusicMixHandle)
        BASSMain.BASS_StreamFree(VoiceMixHandle)
        BASSMain.BASS_StreamFree(MasterMixHandle)
        BASSWMA.BASS_WMA_EncodeClose(hWMAEnc)
        Return True
    End Function

    Public Function SaveToXML(ByVal Filename As String) As Boolean
        Dim xmlstream As System.Xml.XmlTextWriter

        Try
            ' Returns False only when the file cannot be created; each element name written below
            ' is one that LoadFromXML matches.
            xmlstream = New System.Xml.XmlTextWriter(Filename, System.Text.Encoding.UTF8)
        Catch Ex As Exception
            Return False
        End Try


        xmlstream.Formatting = System.Xml.Formatting.Indented
        xmlstream.Indentation = 4
        xmlstream.WriteStartDocument()
        xmlstream.WriteStartElement("Project")
        xmlstream.WriteElementString("MusicFile", wMusicFile)
        xmlstream.WriteElementString("AudioFileCounter", AudioFileCounter)
        xmlstream.WriteElementString("VoiceGain", wVoiceGainDB)
        xmlstream.WriteElementString("MusicLevel", wMusicLevel)
        xmlstream.WriteElementString("VoiceLevel", wVoiceLevel)
        xmlstream.WriteElementString("AudioLibrarySettings.isDefaultProject", AudioLibrarySettings.IsDefaultProject)

        ' The FX collections and the voice list write their own content inside a wrapper element
        ' named for them, and LoadFromXML hands that same name back to their loaders.
        xmlstream.WriteStartElement("VoiceFX")
        VoiceFX.SaveSettings(xmlstream)
        xmlstream.WriteEndElement()

        xmlstream.WriteStartElement("MusicFX")
        MusicFX.SaveSettings(xmlstream)
        xmlstream.WriteEndElement()

        xmlstream.WriteStartElement("VoiceFilesList")
        wVoiceFileList.SaveToXML(xmlstream)
        xmlstream.WriteEndElement()

        xmlstream.WriteEndDocument()
        xmlstream.Close()
        Return True
    End Function


    Public Function LoadFromXML(ByVal Filename As String) As Boolean
        Dim xmlstream As System.Xml.XmlTextReader

        Try
            xmlstream = New System.Xml.XmlTextReader(Filename)
            ' With no resolver, the reader does not fetch external resources the file refers to.
            xmlstream.XmlResolver = Nothing


            ' scan for the beginning of the XML file
            Do Until xmlstream.IsStartElement("Project") Or xmlstream.EOF

                System.Windows.Forms.Application.DoEvents()
                xmlstream.Read()
            Loop

            ' continue to read as long as we haven't gone past the <root> ... </root> element in this XML
            Do While xmlstream.Read

                ' If this is an element in the XML file, check to see if it is one we can handle
                If xmlstream.NodeType = System.Xml.XmlNodeType.Element Then

                    ' we have an <element> ... </element> section, what element is it?
                    Select Case LCase(xmlstream.Name)
                        ' Names are compared in lower case, so MusicFile and musicfile both match;
                        ' elements with no case here are skipped.
                        Case LCase("MusicFile")
                            ' The path is stored directly, so the MusicFile setter's length
                            ' measurement and MusicFileChanged event do not run on load.
                            wMusicFile = xmlstream.ReadString

                        Case LCase("AudioFileCounter")
                            AudioFileCounter = ReadFloat(xmlstream)
                        Case LCase("MusicLevel")
                            wMusicLevel = ReadFloat(xmlstream)
                        Case LCase("VoiceLevel")
                            wVoiceLevel = ReadFloat(xmlstream)
                        Case LCase("AudioLibrarySettings.isDefaultProject")
                            AudioLibrarySettings.IsDefaultProject = ReadBoolean(xmlstream)

                        Case LCase("VoiceFX")
                            VoiceFX.LoadSettings(xmlstream, "VoiceFX")
                        Case LCase("MusicFX")
                            MusicFX.LoadSettings(xmlstream, "MusicFX")
                        Case LCase("VoiceFilesList")
                            wVoiceFileList.LoadFromXML(xmlstream, "VoiceFilesList")
                        Case LCase("VoiceGain")
                            wVoiceGainDB = ReadFloat(xmlstream)

                    End Select
                End If
            Loop
        Catch ex As Exception
            ' A malformed file is reported and its reader closed.
            If xmlstream IsNot Nothing Then xmlstream.Close()
            MsgBox(ex.Message)
            Return False
        End Try
        xmlstream.Close()

        ' A new player is built from the loaded values; the MusicLevel and VoiceLevel setters then
        ' push the stored levels to it, and the gain is applied last.
        Player = New PUSHPlayerClass(wMusicFile, wVoiceFileList)
        Player.VoiceFX = VoiceFX
        VoiceFX.EQ.EQType = FXEQClass.EQTypeEnum.Voice
        Player.MusicFX = MusicFX
        MusicFX.EQ.EQType = FXEQClass.EQTypeEnum.Music
        MusicFX.EQ.Enabled = True
        MusicLevel = wMusicLevel
        VoiceLevel = wVoiceLevel

        MainLevel = ProjectModule.MainVolume
        Player.VoiceGain_dB = wVoiceGainDB

        ProjectFilename = Filename
        Return True
    End Function

    Public Function LoadGlobalPreset(ByVal Filename As String)
        ' Only the voice effects are loaded; StreamRestartFX and VoiceFXChanged follow only a
        ' successful load.
        If VoiceFX.LoadSettingsFromFile(Filename) = True Then
            VoiceFX.StreamRestartFX()
            RaiseEvent VoiceFXChanged()
            Return True
        End If

        Return False

    End Function

    Public Sub UpdateOutStream_Device()
        ' Moves the global mixer, the only played stream, to the configured output device.
        BASSMain.BASS_ChannelSetDevice(Player.BassMixHandle, App.AudioSettings.DeviceN)
    End Sub

    Public Sub ClearRecordedData()
        Me.FileChanged = True
        ' A clone of the current list is saved before it is replaced with an empty one, so Undo
        ' restores the takes; no files are deleted here.
        UndoList.Push(VoiceFileList.GetCloneObj)
        RaiseEvent UndoUpdated()
        VoiceFileList = New VoiceFilesListClass
        RaiseEvent VoiceFileListChanged()
    End Sub

    Public Sub RemoveUnusedFiles()
        Dim AllVoiceFiles As Collection
        Dim FileFound As Boolean
        Dim i As Integer

        Dim FPlayer As New VoiceFilePUSHPlayer
        ' A temporary voice player is set up on the list only to ask which file IDs playback uses,
        ' then stopped.
        FPlayer.Init(wVoiceFileList, 100000)
        Dim FilesInList As Collection = FPlayer.GetUsedFilesList
        FPlayer.Stop()

        AllVoiceFiles = wVoiceFileList.GetFileCollection()

        Dim vClass As VoiceFileClass
        Dim ID As Integer
        For Each vClass In AllVoiceFiles
            FileFound = False
            ID = vClass.ID

            For Each i In FilesInList
                If i = ID Then
                    FileFound = True
                    Exit For
                End If
            Next
            ' A listed file whose ID playback never uses is deleted from disk, with errors
            ' ignored, and dropped from the list.
            If FileFound = False Then 'if file has not found in playlist then file should be deleted

                If My.Computer.FileSystem.FileExists(vClass.Filename) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(vClass.Filename)
                    Catch ex As Exception
                    Finally
                    End Try
                End If
                wVoiceFileList.RemoveFile(ID)
            End If
        Next

        'now remove the left over recordings that are not in the project any more
        FilesInList = New Collection

        ' The second pass deletes take files in WorkPath that no longer appear in the list.
        AllVoiceFiles = wVoiceFileList.GetFileCollection()

        For Each vClass In AllVoiceFiles
            FilesInList.Add(vClass.Filename)
        Next

        Dim FoundFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim fFile As String
        Dim UsedFile As String
        Try
            FoundFiles = My.Computer.FileSystem.GetFiles(WorkPath, FileIO.SearchOption.SearchTopLevelOnly, "*.wma")
        Catch ex As Exception
            ' If WorkPath cannot be listed, the second pass is skipped and the first pass's
            ' changes stand.
            Exit Sub
        End Try

        For Each fFile In FoundFiles
            ' Only numeric names such as 7.wma, the form RecordStart uses, are candidates; other
            ' .wma files are left alone.
            If IsNumeric(System.IO.Path.GetFileNameWithoutExtension(fFile)) Then
                FileFound = False
                For Each UsedFile In FilesInList
                    ' Paths are compared without regard to case, as Windows file names are, nor to
                    ' which separator each side uses.
                    If LCase(fFile).Replace("\", "/") = LCase(UsedFile).Replace("\", "/") Then
                        FileFound = True
                        Exit For
                    End If
                Next

                If FileFound = False Then
                    Try
                        My.Computer.FileSystem.DeleteFile(fFile)
                    Catch ex As Exception
                    Finally
                    End Try
                End If
            End If
        Next
    End Sub

    Public Sub ResetPlayerOBJ()
        ' The copy constructor does not carry over music and voice levels, so SoloChannel
        ' reapplies the stored levels with the last solo choice.
        Player = New PUSHPlayerClass(Player)
        SoloChannel(wLastSoloChecked)


    End Sub


End Class

Public Class Project_AudioLibrarySettingsClass
    ''' <summary>
    ''' Saved and loaded under the element AudioLibrarySettings.isDefaultProject.
    ''' </summary>
    Public IsDefaultProject As Boolean = False
End Class
