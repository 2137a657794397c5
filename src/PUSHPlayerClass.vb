' Plays a music file and a set of recorded voice takes together through a tree of BASS mixer
' streams. The decoded music feeds BassMixMusic and the voice player's output feeds BassMixVoice.
' Each of these passes into its own OutMix stream, and both OutMix streams feed BassMixGlobal, the
' only stream ever started with BASS_ChannelPlay. Volume, gain and effects are set on the two
' BassMix streams. A playback pass runs InitPlayback, Seek, Play and then Stop. With voice files
' on, a worker thread keeps the voice push stream filled until Push returns False or Stop raises
' ExitPlayerThread and joins it.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Threading

Public Class PUSHPlayerClass
    ''' <summary>
    ''' Size in bytes of the voice push buffer; the worker pushes more only while fewer bytes than
    ''' this are queued.
    ''' </summary>
    Private BufferSize As Integer = 88200
    Private wClock As New PlayerClockClass
    Public VoiceFX As FXCollectionClass
    Public MusicFX As FXCollectionClass
    Private wMusicFilePlayer As MusicFilePlayerClass
    Private musicHandle As Integer
    Private MusicEndByte As Integer
    Private BassMixMusic, BassMixVoice As Integer
    Private OutMixMusic, OutMixVoice As Integer
    Private LastSeekTime As Double
    Private BassMixGlobal As Integer
    Public wVoiceFileList As VoiceFilesListClass
    Private wMusicFilePath As String
    Private wMusicLevel As Integer
    Private wVoiceLevel As Integer
    Private VoiceGainDSPHandle As Integer
    Private MusicLevelDSPHandle As Integer
    Private wVoiceGaindB As Integer
    Private vfPlayer As VoiceFilePUSHPlayer
    ''' <summary>
    ''' When False, InitPlayback, Seek, Play and Stop skip the voice player and worker thread,
    ''' leaving only the music path.
    ''' </summary>
    Public PlayVoiceFiles As Boolean = True



    Public ReadOnly Property BassMixHandle() As Integer
        Get
            Return BassMixGlobal
        End Get
    End Property

    Public Property VoiceGain_dB() As Integer
        Get
            Return wVoiceGaindB
        End Get
        Set(ByVal value As Integer)
            ' Removing the old DSP first keeps at most one gain DSP on the voice mixer. At 0 dB
            ' none is attached, so the voice passes unchanged.
            If VoiceGainDSPHandle <> 0 Then
                BASS_ChannelRemoveDSP(BassMixVoice, VoiceGainDSPHandle)
                VoiceGainDSPHandle = 0
            End If
            wVoiceGaindB = value
            If value <> 0 Then
                ' The factor reaches the DSP as an integer scaled by 10000, so a factor of 1.5 is
                ' passed as 15000.
                VoiceGainDSPHandle = BASS_ChannelSetDSP(BassMixVoice, get_GainDSP_memaddress, CInt(Util.Get_Factor_from_dB(value) * 10000), 0)
            End If

        End Set
    End Property

    Public Property MusicFile() As String
        Get
            Return wMusicFilePath
        End Get
        Set(ByVal value As String)
            wMusicFilePath = value
            If musicHandle <> 0 Then
                BASS_StreamFree(musicHandle)
            End If
            musicHandle = BASS_StreamCreateFileEX(0, value, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)
            BASS_Mixer_StreamAddChannel(BassMixMusic, musicHandle, 0)
            ' The level DSP of the previous file is removed, so only one stays attached.
            BASS_ChannelRemoveDSP(BassMixMusic, MusicLevelDSPHandle)
            MusicLevelDSPHandle = BASS_ChannelSetDSP(BassMixMusic, get_GetLevelDSP_memaddress(), 0, 10000)
        End Set
    End Property

    Public Property MusicFilePlayer() As MusicFilePlayerClass
        Get
            Return wMusicFilePlayer
        End Get
        Set(ByVal value As MusicFilePlayerClass)
            ' The previous player's stream is released.
            If wMusicFilePlayer IsNot Nothing Then BASS_StreamFree(wMusicFilePlayer.BassMixHandle)
            wMusicFilePlayer = value
            MusicFile() = value.FileName
        End Set
    End Property

    Public Property LevelVoice() As Integer
        Get
            Return wVoiceLevel
        End Get
        Set(ByVal value As Integer)
            wVoiceLevel = value
            ' Levels are percentages turned into a volume attribute, so 75 gives 0.75.
            BASS_ChannelSetAttribute(BassMixVoice, BASS_ATTRIB_VOL, CSng(wVoiceLevel / 100))
        End Set
    End Property

    Public Property LevelMusic() As Integer
        Get
            Return wMusicLevel
        End Get
        Set(ByVal value As Integer)
            wMusicLevel = value
            BASS_ChannelSetAttribute(BassMixMusic, BASS_ATTRIB_VOL, CSng(wMusicLevel / 100))
        End Set
    End Property

    Public Function GetVoiceRMS() As Integer
        Dim L, R As Integer
        GetRMSLevel(OutMixVoice, L, R)
        ' Averages the left and right readings of the voice out-mixer; CInt rounds halves to even,
        ' so readings 2 and 3 give 2.
        Return CInt((L + R) / 2)
    End Function

    Public Function GetMusicRMS() As Integer
        Dim L, R As Integer
        GetRMSLevel(OutMixMusic, L, R)
        Return CInt((L + R) / 2)
    End Function

    Sub InitPlayback()
        If PlayVoiceFiles Then
            ' A new player and thread are made on every call because a Thread can be started only
            ' once, so InitPlayback must run again before each Play that plays voice files.
            vfPlayer = New VoiceFilePUSHPlayer
            PlayerThread = New System.Threading.Thread(AddressOf PlayerThreadProc)
            vfPlayer.Init(wVoiceFileList, BufferSize)
            BASS_Mixer_StreamAddChannel(BassMixVoice, vfPlayer.OutStream, 0)
            VoiceFX.StreamApplyFX(BassMixVoice)
        End If


        MusicFX.StreamApplyFX(BassMixMusic)

        ' 88200 / 4 / 44100 gives 0.5, and 0.7 of that is 0.35.
        BufferRefillTime = BufferSize / 4 / 44100 * 0.7
    End Sub

    Sub Seek(ByVal TimePos As Double)
        ' Play starts the clock from this value, so the shown time matches the position last
        ' sought.
        LastSeekTime = TimePos
        BASS_ChannelSetPosition(musicHandle, BASS_ChannelSeconds2Bytes(musicHandle, TimePos), 0)
        If PlayVoiceFiles Then
            vfPlayer.Seek(TimePos)
            ' One push right after seeking fills the voice stream from the new position before the
            ' mixer is updated.
            vfPlayer.Push()
        End If
        ' Renders 400 ms of the global mixer's buffer so sound from the new position is ready when
        ' Play starts.
        BASS_ChannelUpdate(BassMixGlobal, 400)
    End Sub

    Sub Play()
        PrevFillTime = DateAndTime.Timer
        ExitPlayerThread = False
        wClock.SetTime(LastSeekTime)
        BASS_ChannelPlay(BassMixGlobal, 0)
        If PlayVoiceFiles Then
            PlayerThread.Start()
        End If

    End Sub

    Sub [Stop]()
        If PlayVoiceFiles Then
            ' The flag is set under the same lock the worker reads it with; Join then waits until
            ' the worker has left its loops before the voice player is stopped.
            SyncLock ThreadLock
                ExitPlayerThread = True
            End SyncLock
            PlayerThread.Join()

            vfPlayer.Stop()

            VoiceFX.StreamRemoveFX()
            BASS_Mixer_ChannelRemove(vfPlayer.OutStream)

        End If

        MusicFX.StreamRemoveFX()

        BASS_ChannelStop(musicHandle)
        BASS_ChannelStop(BassMixGlobal)
    End Sub

    Public Function GetCurTime() As Double
        Return wClock.GetTime()
    End Function


    Private PrevFillTime As Double
    Private BufferRefillTime As Double
    Private ThreadLock As New Object 'Object used to avoid race conditions on ExitPlayerThread
    Private ExitPlayerThread As Boolean
    Private PlayerThread As Thread

    Private Sub PlayerThreadProc()
        Dim b As Integer = 0
        Dim bExitThread As Boolean

        ' And evaluates both sides, so Push runs on every pass, including the pass after the exit
        ' flag was seen.
        Do While vfPlayer.Push() And Not bExitThread
            Do
                SyncLock ThreadLock
                    bExitThread = ExitPlayerThread
                End SyncLock
                If bExitThread Then
                    Exit Do
                End If

                ' With a null buffer and length 0, BASS_StreamPutData adds nothing and returns the
                ' bytes still queued in the push stream.
                b = BASS_StreamPutData(vfPlayer.OutStream, IntPtr.Zero, 0)
                ' While a full buffer is queued the thread sleeps 5 ms and checks again; once less
                ' is queued it leaves the inner loop so the outer loop pushes more.
                If b >= BufferSize Then
                    System.Threading.Thread.Sleep(5)
                Else
                    Exit Do
                End If
            Loop
        Loop
    End Sub

    Public Sub New(ByVal MusicFilePath As String, ByVal VoiceFilesList As VoiceFilesListClass)
        BassMixMusic = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        BassMixVoice = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        OutMixMusic = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        OutMixVoice = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        BassMixGlobal = BASS_Mixer_StreamCreate(44100, 2, 131072)
        BASS_ChannelStop(BassMixGlobal)


        BASS_Mixer_StreamAddChannel(OutMixMusic, BassMixMusic, 0)
        BASS_Mixer_StreamAddChannel(OutMixVoice, BassMixVoice, 0)
        BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixMusic, 0)
        BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixVoice, 0)


        ' Level DSPs go on the OutMix streams, the same streams GetVoiceRMS and GetMusicRMS read.
        BASS_ChannelSetDSP(OutMixMusic, get_GetLevelDSP_memaddress(), 0, 10000)
        BASS_ChannelSetDSP(OutMixVoice, get_GetLevelDSP_memaddress(), 0, 10000)
        ' The MusicFile setter adds its stream to BassMixMusic, so it can run only after the mixer
        ' tree exists.
        MusicFile() = MusicFilePath
        wVoiceFileList = VoiceFilesList
    End Sub

    ''' <summary>
    ''' Builds a new mixer tree like the source's, with the source's master volume, music file,
    ''' voice list and gain, and shares its FX collection objects; music and voice levels are not
    ''' copied.
    ''' </summary>
    Public Sub New(ByVal SrcObj As PUSHPlayerClass)
        Dim vol As Single
        BASS_ChannelGetAttribute(SrcObj.BassMixHandle, BASS_ATTRIB_VOL, vol)
        BassMixMusic = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        BassMixVoice = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        OutMixMusic = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        OutMixVoice = BASS_Mixer_StreamCreate(44100, 2, 2228224)
        BassMixGlobal = BASS_Mixer_StreamCreate(44100, 2, 131072)
        BASS_ChannelStop(BassMixGlobal)
        BASS_ChannelSetAttribute(BassMixGlobal, BASS_ATTRIB_VOL, vol)

        BASS_Mixer_StreamAddChannel(OutMixMusic, BassMixMusic, 0)
        BASS_Mixer_StreamAddChannel(OutMixVoice, BassMixVoice, 0)
        BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixMusic, 0)
        BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixVoice, 0)

        BASS_ChannelSetDSP(OutMixMusic, get_GetLevelDSP_memaddress(), 0, 10000)
        BASS_ChannelSetDSP(OutMixVoice, get_GetLevelDSP_memaddress(), 0, 10000)
        MusicFile() = SrcObj.MusicFile
        wVoiceFileList = SrcObj.wVoiceFileList
        VoiceFX = SrcObj.VoiceFX
        MusicFX = SrcObj.MusicFX
        VoiceGain_dB() = SrcObj.VoiceGain_dB

    End Sub

End Class
