''' <summary>The start, and the jobs of frmPlayer's controls, through the running program.</summary>
Public Class ProgramTests

    <Fact>
    Public Sub Start_OpensNewProjectAndLibrary_CloseWritesSettingsAndLibrary()
        TestProgram.Start()
        Assert.NotNull(Project)
        Assert.NotNull(Project.Player)
        Assert.Equal("", Project.MusicFile)
        Assert.NotNull(frmAudioLibraryOBJ)
        Assert.Contains(FXEQClass.EmptyPresetName, frmPlayerOBJ.ComboEQPreset.Items.Cast(Of String))

        TestProgram.Close()
        Assert.True(IO.File.Exists(UTIL_GetAbsolutePath(Global.EvdeTra.My.MySettings.Default.IniPath)))
        Assert.True(IO.File.Exists(UTIL_GetAbsolutePath(Global.EvdeTra.My.MySettings.Default.LibraryPath)))
    End Sub
End Class

Public Class PlayerFormTests

    <Fact>
    Public Sub SoloVoice_SilencesTheMusicWhilePlaying_AndUncheckingBringsItBack()
        TestProgram.Start()
        Project.MusicFile = TestProgram.MakeSong("solo.mp3", 6)
        frmPlayerOBJ.BtnPlay.PerformClick()
        TestProgram.Pump(0.4)
        Assert.InRange(Project.GetMusicRMS(), 1000, 30000)
        frmPlayerOBJ.CheckBox7.Checked = True
        frmPlayerOBJ.CheckBox6.Checked = True
        Assert.False(frmPlayerOBJ.CheckBox7.Checked)
        TestProgram.Pump(0.4)
        Assert.Equal(0, Project.GetMusicRMS())
        frmPlayerOBJ.CheckBox6.Checked = False
        TestProgram.Pump(0.4)
        Assert.InRange(Project.GetMusicRMS(), 1000, 30000)
        frmPlayerOBJ.BtnStop.PerformClick()
    End Sub

    <Fact>
    Public Sub Clear_EmptiesTheTakes_AndUndoBringsThemBack()
        TestProgram.Start()
        Project.Test_AddVoiceFile(TestProgram.MakeSong("clear.wav", 1), 0)
        frmPlayerOBJ.ClearRecordedDataToolStripMenuItem.PerformClick()
        Assert.Equal(0, Project.VoiceFileList.GetFileCollection.Count)
        Assert.True(frmPlayerOBJ.ToolStripButton6.Enabled)
        frmPlayerOBJ.ToolStripButton6.PerformClick()
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
    End Sub

    <Fact>
    Public Sub BoostRadio_SetsTheVoiceGain()
        TestProgram.Start()
        frmPlayerOBJ.RadioButton4.PerformClick()
        Assert.Equal(6, Project.VoiceGainDB)
        Assert.Equal(6, Project.Player.VoiceGain_dB)
    End Sub

    <Fact>
    Public Sub WmaButton_ExportsTheProjectToTheChosenFile()
        TestProgram.Start()
        Project.MusicFile = TestProgram.MakeSong("wma.mp3", 3)
        Dim Target As String = TestProgram.Media & "/button.wma"
        Dim Answer As New FileDialogAnswer(Target)
        frmPlayerOBJ.ToolStripButton3.PerformClick()
        Assert.InRange(UTIL_GetAudioFileLength(Target), Project.GetAudioLength(), Project.GetAudioLength() + 0.6)
    End Sub
End Class
