Imports System.Runtime.InteropServices

''' <summary>Opening songs, tags, the take player, recording, export and the level DSPs.</summary>
Public Class AudioTests

    <Fact>
    Public Sub AudioFileLength_IsTheSongsLength_AndZeroForAMissingFile()
        ' The range 1.97 to 2.06 leaves room for a small difference between the requested two
        ' seconds and the encoded length, while a path that does not exist must give exactly 0.0
        ' rather than throw.
        Dim Song As String = TestProgram.MakeSong("two.mp3", 2)
        Assert.InRange(UTIL_GetAudioFileLength(Song), 1.97, 2.06)
        Assert.Equal(0.0, UTIL_GetAudioFileLength(Song & ".missing"))
    End Sub

    <Fact>
    Public Sub TagReader_ReadsTitleAndArtist_AndKeepsUnknownForAMissingFile()
        Dim Tags As New TagReaderClass(TestProgram.MakeSong("tagged.mp3", 1, Title:="Blue Moon", Artist:="The Singers"))
        Assert.Equal("Blue Moon", Tags.Title)
        Assert.Equal("The Singers", Tags.Artist)
        ' Ogg keeps its tags in the stream, not in the container.
        Dim OggTags As New TagReaderClass(TestProgram.MakeSong("tagged.ogg", 1, Title:="Ogg Moon", Artist:="Ogg Singers"))
        Assert.Equal("Ogg Moon", OggTags.Title)
        Assert.Equal("Ogg Singers", OggTags.Artist)
        ' A path that does not exist must still build the reader, leaving the title at "Unknown".
        Assert.Equal("Unknown", New TagReaderClass(TestProgram.Media & "/none.mp3").Title)
    End Sub

    <Fact>
    Public Sub VoiceFilePUSHPlayer_PushesSilenceUntilTheTake_ThenTheTake_ThenEnds()
        Dim List As New VoiceFilesListClass
        List.AddRecording(TestProgram.MakeSong("take1.wav", 1), 1.0)
        Dim Player As New VoiceFilePUSHPlayer
        Player.Init(List, 100000)
        Player.Seek(0)
        Dim Pushes As Integer = 0
        ' Push returns False once the stream has ended, so the loop drains the whole list.
        While Player.Push()
            Pushes += 1
        End While
        Dim s() As Short = TestProgram.ReadChannel(Player.OutStream, 400000)
        ' With the take added at 1.0 s, the output should hold about one second of silence and
        ' then the one-second take; 176400 is 2 s × 44100 × 2 interleaved channels.
        Assert.InRange(s.Length, 176400, 200000)
        ' Exactly zero before 1.0 s shows the player writes true silence until the take's start
        ' time.
        Assert.Equal(0.0, TestProgram.RMS(s, 0, 1))
        ' The window 1.01 to 1.99 stays clear of both edges of the take.
        Assert.InRange(TestProgram.RMS(s, 1.01, 1.99), 1000, 30000)
    End Sub

    <Fact>
    Public Sub RecorderClassV2_RecordsTheInputWithLevels_AndFailsWithoutTargetFolder()
        ' The variable points the recorder at a five-second song and is cleared after Stop so
        ' later tests do not see it.
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT", TestProgram.MakeSong("input.wav", 5))
        Dim Target As String = TestProgram.Media & "/take.wma"
        Dim Recorder As New RecorderClassV2(Target, 44100, 2, -1)
        Assert.True(Recorder.InitRecording())
        Recorder.Start()
        Threading.Thread.Sleep(1000)
        Dim L, R As Integer
        Recorder.GetRMS(L, R)
        Threading.Thread.Sleep(1000)
        Recorder.Stop()
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT", Nothing)
        ' L and R were read after one second of recording, and the message shows both if either is
        ' too low.
        Assert.True(L > 1000 And R > 1000, L & " " & R)
        ' The two one-second sleeps around GetRMS give about two seconds, so 1.8 to 2.4 s.
        Assert.InRange(UTIL_GetAudioFileLength(Target), 1.8, 2.4)
        Assert.InRange(TestProgram.RMS(TestProgram.ReadSamples(Target), 0.2, 1.8), 1000, 30000)
        ' The same recorder records again.
        Assert.True(Recorder.InitRecording())
        Recorder.Start()
        Threading.Thread.Sleep(600)
        Recorder.Stop()
        ' A recording of about 600 ms must replace the earlier two-second file rather than add to
        ' it.
        Assert.InRange(UTIL_GetAudioFileLength(Target), 0.4, 1.0)

        Dim Failing As New RecorderClassV2(TestProgram.Media & "/missing/take.wma", 44100, 2, -1)
        Assert.False(Failing.InitRecording())
        ' A target in a folder that does not exist makes InitRecording return False and leaves
        ' this message in GetInitError.
        Assert.Equal("Error initializing encoder", Failing.GetInitError)
    End Sub

    <Fact>
    Public Sub TestFormPlayers_SeekTwiceWhileStopped_AndANewMusicPlayerReplacesTheOld()
        TestProgram.Start()
        Dim List As New VoiceFilesListClass
        List.AddRecording(TestProgram.MakeSong("long.wav", 4), 0)
        Dim Voices As New VoiceFilesPlayerClass(List)
        Voices.InitPlayback()
        ' The test passes only if seeking twice and then stopping, without ever playing, raises no
        ' exception.
        Voices.Seek(1)
        Voices.Seek(2)
        Voices.Stop()

        Dim Player As New PlayerClass(TestProgram.MakeSong("old.wav", 3), New VoiceFilesListClass)
        ' The music player is replaced before InitPlayback, so the level below must come from
        ' new.wav alone.
        Player.MusicFilePlayer = New MusicFilePlayerClass(TestProgram.MakeSong("new.wav", 3))
        Player.PlayVoiceFiles = False
        Player.MusicFX = New FXCollectionClass
        Player.InitPlayback()
        Player.Seek(0)
        Player.Play()
        TestProgram.Pump(0.5)
        Dim Level As Integer = Player.GetMusicRMS()
        ' The mix stream is freed by its handle because this player is never stopped.
        BASS_StreamFree(Player.BassMixHandle)
        ' One sine at an eighth of full scale; both together would be twice as loud.
        Assert.InRange(Level, 2000, 4000)
    End Sub

    <Fact>
    Public Sub ExportToWMA_WritesTheMusicAndTheTake()
        Dim Export As New ProjectClass
        Export.MusicFile = TestProgram.MakeSong("music3.mp3", 3)
        ' The one-second 880 Hz take starts at 2.5 s, so it ends at 3.5 s, past the three-second
        ' music; hence 3.0 to 4.0 s.
        Export.Test_AddVoiceFile(TestProgram.MakeSong("take2.wav", 1, "sine=frequency=880"), 2.5)
        Dim Target As String = TestProgram.Media & "/mix.wma"
        Assert.True(Export.ExportToWMA(Target))
        Assert.InRange(UTIL_GetAudioFileLength(Target), 3.0, 4.0)
        ' The window 2.6 to 3.3 s lies inside the take.
        Assert.InRange(TestProgram.RMS(TestProgram.ReadSamples(Target), 2.6, 3.3), 1000, 40000)
        Assert.False(Export.ExportToWMA(TestProgram.Media & "/missing/mix.wma"))
    End Sub

    <Fact>
    Public Sub MusicLevel_IsMeasuredWhilePlaying_AndZeroBefore()
        TestProgram.Start()
        Project.MusicFile = TestProgram.MakeSong("music5.mp3", 5)
        ' Before InitPlayback nothing is playing, so the level must be 0.
        Assert.Equal(0, Project.GetMusicRMS())
        Project.Player.InitPlayback()
        Project.Player.Seek(0)
        Project.Player.Play()
        TestProgram.Pump(0.5)
        Dim Level As Integer = Project.GetMusicRMS()
        Project.Player.Stop()
        Assert.InRange(Level, 1000, 30000)
    End Sub

    <Fact>
    Public Sub VoiceGain_6dB_DoublesTheTakesLevel_And0dBRemovesIt()
        TestProgram.Start()
        Project.Test_AddVoiceFile(TestProgram.MakeSong("take5.wav", 5), 0)
        Project.Player.InitPlayback()
        Project.Player.Seek(0)
        Project.Player.Play()
        TestProgram.Pump(0.5)
        Dim Plain As Integer = Project.GetVoiceRMS()
        ' +6 dB is a factor of 10^(6/20) ≈ 1.995, so the ratio checked below is 1.9 to 2.1.
        Project.Player.VoiceGain_dB = 6
        ' The 0.8 s pump lets the new gain reach the measured level before it is read.
        TestProgram.Pump(0.8)
        Dim Boosted As Integer = Project.GetVoiceRMS()
        Project.Player.VoiceGain_dB = 0
        TestProgram.Pump(0.8)
        Dim Again As Integer = Project.GetVoiceRMS()
        Project.Player.Stop()
        ' The shared player is reset so later tests start from a fresh one.
        Project.ResetPlayerOBJ()
        Assert.InRange(Boosted / Plain, 1.9, 2.1)
        Assert.InRange(Again / Plain, 0.95, 1.05)
    End Sub

    <Fact>
    Public Sub ATakeWithOnlyTheLeftSide_IsMono_AndPlaysLeftOnBothSides()
        Dim List As New VoiceFilesListClass
        ' The pan filter copies the signal to the left side and multiplies it by 0 for the right
        ' side, so the right side is silent.
        List.AddRecording(TestProgram.MakeSong("left.wav", 1, Filter:="pan=stereo|c0=c0|c1=0*c0"), 0)
        ' The first recording is read at index 1.
        Dim Take As VoiceFileClass = List.GetFileCollection(1)
        Assert.True(Take.TreatAsMono)
        Assert.Equal(0, Take.MonoChannel)

        Dim Player As New VoiceFilePUSHPlayer
        Player.Init(List, 100000)
        Player.Seek(0)
        Player.Push()
        Dim s() As Short = TestProgram.ReadChannel(Player.OutStream, 100000)
        Assert.InRange(TestProgram.RMS(s, 0.1, 0.5), 1000, 30000)
        ' Samples are interleaved left then right, so stepping by 2 compares each left sample with
        ' its right partner.
        For i As Integer = 0 To s.Length - 2 Step 2
            Assert.Equal(s(i), s(i + 1))
        Next
    End Sub
End Class
