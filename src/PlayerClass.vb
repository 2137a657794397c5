''' <summary>
''' Sets up and drives synchronized music and voice playback through a BASS mixer tree. The
''' constructor builds a playable master mixer fed by two decode-only submixes, one for music and
''' one for voice; each submix takes one player's stream and gets a level DSP, which GetMusicRMS and
''' GetVoiceRMS read. Both players share one PlayerClockClass that measures elapsed seconds from
''' DateAndTime.Timer. Seek records the position, and Play moves the clock to that position before
''' starting the players. The expected order is to construct, call InitPlayback, optionally Seek,
''' then Play, and finally Stop.
''' </summary>
Public Class PlayerClockClass
    Private Stime As Double

    Public Sub Reset()
        Stime = DateAndTime.Timer
    End Sub

    Public Function GetTime() As Double
        GetTime = DateAndTime.Timer - Stime
        ' Timer counts seconds since midnight, so a negative difference means midnight has passed.
        ' For example, with Stime=86390 and Timer=5, Stime becomes -10 and the result is 15.
        If GetTime < 0 Then
            'Handle midnight - at midnight Timer resets to zero:
            Stime = -1 * (86400 - Stime)
            GetTime = DateAndTime.Timer - Stime
        End If
    End Function

    Public Sub SetTime(ByVal Secs As Double)
        ' Back-dates the start so that GetTime returns Secs at this moment and keeps counting from
        ' there.
        Stime = DateAndTime.Timer - Secs
    End Sub
End Class

Public Class PlayerClass
    Public ReadOnly BassMixHandle
    Private wMusicHandle As Integer
    Private wVoiceHandle As Integer

    Public VoiceFX As FXCollectionClass
    Public MusicFX As FXCollectionClass

    Public VoiceFilesPlayer As VoiceFilesPlayerClass
    Private wMusicFilePlayer As MusicFilePlayerClass
    Public PlayVoiceFiles As Boolean = True

    Private wClock As PlayerClockClass
    Private IsPlaying As Boolean
    Private LastSeekTime As Double



    Private curVoiceGain As Int32
    Private VoiceGainDSPHandle As Int32
    Public Property VoiceGain_dB() As Int32
        Get
            Return Me.curVoiceGain
        End Get
        Set(ByVal value As Int32)
            ' Any previous gain DSP is removed first so that gains never stack; a value of 0
            ' leaves no DSP attached at all.
            If VoiceGainDSPHandle <> 0 Then
                BASS_ChannelRemoveDSP(Me.VoiceFilesPlayer.BassMixHandle, VoiceGainDSPHandle)
                VoiceGainDSPHandle = 0
            End If
            curVoiceGain = value
            If value <> 0 Then
                VoiceGainDSPHandle = BASS_ChannelSetDSP(Me.VoiceFilesPlayer.BassMixHandle, get_GainDSP_memaddress(), Get_Factor_from_dB(value) * 10000, 0)
            End If
        End Set
    End Property

    Public Function GetVoiceRMS() As Int32
        Dim L, R As Int32
        GetRMSLevel(wVoiceHandle, L, R)
        ' "/" yields a Double that is rounded on conversion to Int32 using banker's rounding, so
        ' L=2 and R=3 give 2, while L=3 and R=4 give 4.
        Return (L + R) / 2
    End Function

    Public Function GetMusicRMS() As Int32
        Dim L, R As Int32
        GetRMSLevel(wMusicHandle, L, R)
        Return (L + R) / 2
    End Function

    Public Property MusicFilePlayer() As MusicFilePlayerClass
        Get
            Return wMusicFilePlayer
        End Get
        Set(ByVal value As MusicFilePlayerClass)
            ' The previous player's stream leaves the music submix and is released.
            If wMusicFilePlayer IsNot Nothing Then BASS_StreamFree(wMusicFilePlayer.BassMixHandle)
            wMusicFilePlayer = value

            ' The new player is only wired into the music submix here; it receives the shared
            ' clock when InitPlayback runs.
            BASS_Mixer_StreamAddChannel(wMusicHandle, wMusicFilePlayer.BassMixHandle, 0)

            BASS_ChannelSetDSP(wMusicFilePlayer.BassMixHandle, get_GetLevelDSP_memaddress(), 0, 10000)
        End Set
    End Property

    Public Property LevelVoice() As Integer
        Get
            Return Me.VoiceFilesPlayer.Level
        End Get
        Set(ByVal value As Integer)
            Me.VoiceFilesPlayer.Level = value
        End Set
    End Property

    Public Property LevelMusic() As Integer
        Get
            Return Me.wMusicFilePlayer.Level
        End Get
        Set(ByVal value As Integer)
            Me.wMusicFilePlayer.Level = value
        End Set
    End Property

    Public Function GetCurTime() As Double
        GetCurTime = wClock.GetTime
    End Function

    ''' <summary>
    ''' The position is stored so that the next Play starts the clock from it rather than from zero.
    ''' </summary>
    Public Sub Seek(ByVal TimePos As Double)
        wMusicFilePlayer.Seek(TimePos)
        VoiceFilesPlayer.Seek(TimePos)
        LastSeekTime = TimePos
    End Sub


    Public Sub [Stop]()
        ' Stop does nothing unless Play has run; the voice player is stopped only when
        ' PlayVoiceFiles is set.
        If IsPlaying Then
            wMusicFilePlayer.Stop()
            MusicFX.StreamRemoveFX()
            If PlayVoiceFiles Then
                VoiceFilesPlayer.Stop()
                VoiceFX.StreamRemoveFX()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Effects are applied after each player's InitPlayback, on the stream that the player exposes.
    ''' </summary>
    Public Sub InitPlayback()
        wMusicFilePlayer.wClock = wClock
        wMusicFilePlayer.InitPlayback()
        MusicFX.StreamApplyFX(wMusicFilePlayer.BassMixHandle)

        If PlayVoiceFiles Then
            wMusicFilePlayer.wClock = wClock
            VoiceFilesPlayer.InitPlayback()
            VoiceFX.StreamApplyFX(VoiceFilesPlayer.BassMixHandle)
        End If
    End Sub

    Public Sub Play()
        BASS_ChannelPlay(BassMixHandle, 0)
        ' The clock is set after the master starts, so the players read the sought position from
        ' their first tick.
        wClock.SetTime(LastSeekTime)
        wMusicFilePlayer.Play()
        If PlayVoiceFiles Then
            VoiceFilesPlayer.Play()
        End If
        IsPlaying = True
    End Sub

    Public Sub New(ByVal MusicFilePath As String, ByVal VoiceFilesList As VoiceFilesListClass)
        wClock = New PlayerClockClass
        LastSeekTime = 0
        ' The flags are 0 rather than BASS_STREAM_DECODE, so this is the only stream that
        ' BASS_ChannelPlay outputs.
        BassMixHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, 0)

        ' These submixes are never played directly; the master mixer pulls their data.
        wMusicHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)
        wVoiceHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)

        wMusicFilePlayer = New MusicFilePlayerClass(MusicFilePath)
        VoiceFilesPlayer = New VoiceFilesPlayerClass(VoiceFilesList)

        'Set clock
        wMusicFilePlayer.wClock = wClock
        VoiceFilesPlayer.wClock = wClock

        'Link all player channels to Mixer
        BASS_Mixer_StreamAddChannel(BassMixHandle, wMusicHandle, 0)
        BASS_Mixer_StreamAddChannel(BassMixHandle, wVoiceHandle, 0)

        BASS_Mixer_StreamAddChannel(wMusicHandle, wMusicFilePlayer.BassMixHandle, 0)
        BASS_Mixer_StreamAddChannel(wVoiceHandle, VoiceFilesPlayer.BassMixHandle, 0)

        ' The level DSPs sit on the submixes, so each RMS reading covers its whole branch of the
        ' tree.
        BASS_ChannelSetDSP(wMusicHandle, get_GetLevelDSP_memaddress(), 0, 10000)
        BASS_ChannelSetDSP(wVoiceHandle, get_GetLevelDSP_memaddress(), 0, 10000)

    End Sub
End Class
