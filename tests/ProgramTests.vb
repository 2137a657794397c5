''' <summary>The start, and the jobs of frmPlayer's controls, through the running program.</summary>
Public Class ProgramTests

    <Fact>
    Public Sub Start_OpensNewProjectAndLibrary_CloseWritesSettingsAndLibrary()
        TestProgram.Start()
        ' Start must leave a project with a player, no music file, and the library form created.
        Assert.NotNull(Project)
        Assert.NotNull(Project.Player)
        Assert.Equal("", Project.MusicFile)
        Assert.NotNull(frmAudioLibraryOBJ)
        Assert.Contains(FXEQClass.EmptyPresetName, frmPlayerOBJ.ComboEQPreset.Items.Cast(Of String))
        ' The mic level tab is only kept where the OS major version is 5 or less.
        Assert.Equal(Environment.OSVersion.Version.Major <= 5, frmPlayerOBJ.TabControl1.TabPages.Contains(frmPlayerOBJ.TabPage5))

        TestProgram.Close()
        ' Closing writes the settings file and the library file to the paths the settings name.
        Assert.True(IO.File.Exists(UTIL_GetAbsolutePath(Global.EvdeTra.My.MySettings.Default.IniPath)))
        Assert.True(IO.File.Exists(UTIL_GetAbsolutePath(Global.EvdeTra.My.MySettings.Default.LibraryPath)))
    End Sub
End Class

''' <summary>
''' Each test calls TestProgram.Start, which drops the running player's changes and opens a new one,
''' so no test sees another's project.
''' </summary>
Public Class PlayerFormTests

    <Fact>
    Public Sub OpenSongButton_ShowsTitleAndArtist_AndTheScrollBarSpansTheSong()
        TestProgram.Start()
        Dim Song As String = TestProgram.MakeSong("open.mp3", 12, Title:="Open Me", Artist:="Opener")
        ' The answerer is made before the click because the open dialog is modal; its timer types
        ' the path and presses Open while the click waits.
        Dim Answer As New FileDialogAnswer(Song)
        frmPlayerOBJ.Button7.PerformClick()
        Assert.Equal(Song, Project.MusicFile)
        Assert.Equal("Open Me", frmPlayerOBJ.LabelSong1.Text)
        Assert.Equal("Opener", frmPlayerOBJ.LabelArtist1.Text)
        ' A 12 s song makes Maximum minus LargeChange equal 12, so the bar spans the length in
        ' seconds.
        Assert.Equal(12, frmPlayerOBJ.HScrollBar1.Maximum - frmPlayerOBJ.HScrollBar1.LargeChange)
    End Sub

    <Fact>
    Public Sub PlayForwardRewindStop_MoveThroughTheSong_AndTheMetersShowItsLevel()
        TestProgram.Start()
        ' Silent for the first 10 s, then the tone: the music meter tells which part plays.
        Project.MusicFile = TestProgram.MakeSong("transport.wav", 30, Filter:="volume=0:enable='lt(t,10)'")
        ' Stop with nothing playing leaves the program running.
        frmPlayerOBJ.BtnStop.PerformClick()
        frmPlayerOBJ.BtnPlay.PerformClick()
        TestProgram.Pump(0.5)
        ' The first 10 s are silent, so half a second into play the music meter reads 0.
        Assert.Equal(0, frmPlayerOBJ.VuMeterMusic.Value)
        frmPlayerOBJ.BtnForward.PerformClick()
        TestProgram.Pump(0.5)
        ' Forward lands between 10 and 12 s, inside the tone, where the meter reads 200 to 400.
        Assert.InRange(Project.Player.GetCurTime(), 10, 12)
        Assert.InRange(frmPlayerOBJ.VuMeterMusic.Value, 200, 400)
        frmPlayerOBJ.BtnRewind.PerformClick()
        TestProgram.Pump(0.3)
        Assert.InRange(Project.Player.GetCurTime(), 0, 1)
        frmPlayerOBJ.BtnStop.PerformClick()
        ' After Stop, Play is enabled again and the playback timer is off.
        Assert.True(frmPlayerOBJ.BtnPlay.Enabled And Not frmPlayerOBJ.TimerPlayback.Enabled)

        ' A full meter is lit across its width after its bars are made narrower.
        Dim Meter As Object = frmPlayerOBJ.VuMeterMusic
        Meter.Value = Meter.MaxValue
        Meter.BarWidth = 1
        Dim Size As Drawing.Size = Meter.Size
        Dim Drawn As New Drawing.Bitmap(Size.Width, Size.Height)
        Meter.DrawToBitmap(Drawn, New Drawing.Rectangle(Drawing.Point.Empty, Size))
        ' The pixel three quarters across and halfway down must differ from the back colour, so
        ' the lit bars reach that far at a bar width of 1.
        Assert.NotEqual(Meter.BackColor.ToArgb(), Drawn.GetPixel(Size.Width * 3 \ 4, Size.Height \ 2).ToArgb())

        ' A second Stop changes nothing; Forward while stopped, then Play, plays from the new place.
        frmPlayerOBJ.BtnStop.PerformClick()
        frmPlayerOBJ.BtnForward.PerformClick()
        frmPlayerOBJ.BtnPlay.PerformClick()
        TestProgram.Pump(0.5)
        Assert.InRange(frmPlayerOBJ.VuMeterMusic.Value, 200, 400)
        frmPlayerOBJ.BtnStop.PerformClick()
    End Sub

    <Fact>
    Public Sub GlobalPreset_SavedUnderANameLoadsBackIntoTheVoiceFX()
        TestProgram.Start()
        Project.VoiceFX.Reverb.Enabled = True
        Project.VoiceFX.Reverb.sfReverbTime = 1800
        ' The name typed into the combo is the one the split button saves the voice effects under.
        frmPlayerOBJ.ComboGlobalPresets.Text = "Hall"
        frmPlayerOBJ.ToolStripSplitButton2.PerformButtonClick()
        Assert.Contains("Hall", frmPlayerOBJ.ComboGlobalPresets.Items.Cast(Of String))

        Project.VoiceFX.Reverb.Enabled = False
        Project.VoiceFX.Reverb.sfReverbTime = 500
        ' After the reverb is changed, ToolStripButton4 loads "Hall" back, restoring 1800 on
        ' HScrReverbSize and checking ChkReverb.
        frmPlayerOBJ.ToolStripButton4.PerformClick()
        Assert.True(Project.VoiceFX.Reverb.Enabled)
        Assert.Equal(1800, frmPlayerOBJ.HScrReverbSize.Value)
        Assert.True(frmPlayerOBJ.ChkReverb.Checked)
    End Sub

    <Fact>
    Public Sub Setup_ListsTheDevicesAndTheLibrarysFolders_AndOkKeepsTheChoice()
        TestProgram.Start()
        AudioLibrary.SetScanDirs("|" & TestProgram.Media & "/a|" & TestProgram.Media & "/b")
        frmPlayerOBJ.SettingsToolStripMenuItem.PerformClick()
        Dim Setup As frmConfig = Application.OpenForms.OfType(Of frmConfig).Last()
        ' The list shows each scan folder without the "|" that precedes it in the stored string.
        Assert.Equal({TestProgram.Media & "/a", TestProgram.Media & "/b"}, Setup.ListBox1.Items.Cast(Of String))
        Assert.Equal(1, Setup.ListBox3.Items.Count)
        Assert.Equal(0, Setup.ListBox2.SelectedIndex)

        ' BASS_STUB_INPUT points at a generated song only while the input test starts, and is
        ' cleared so later tests do not see it.
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT", TestProgram.MakeSong("setup.wav", 3))
        Setup.BtnTestInput.PerformClick()
        TestProgram.Pump(0.5)
        Assert.True(Setup.RecTestTimer.Enabled)
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT", Nothing)

        Setup.TabControl1.SelectedTab = Setup.TabPage2
        ' A folder inside a listed one is refused; one whose name only begins like it is added.
        Dim Pick As New FolderDialogAnswer(Setup.FolderBrowserDialog1, TestProgram.Media & "/a/inner")
        ' Both answerers wait before the click: the folder dialog gets "a/inner", and Answered
        ' records that a message box was pressed.
        Dim Refused As New MessageAnswer()
        Setup.btn_Add.PerformClick()
        Assert.True(Refused.Answered)
        ' "/bb" shares only a prefix with "/b", so it is added as a third folder.
        Pick = New FolderDialogAnswer(Setup.FolderBrowserDialog1, TestProgram.Media & "/bb")
        Dim Answer As New MessageAnswer()
        Setup.btn_Add.PerformClick()
        Assert.Equal(3, Setup.ListBox1.Items.Count)
        Setup.ListBox1.SelectedIndex = 2
        ' Deleting index 2 ("/bb") and then index 0 ("/a") leaves only "/b", which OK stores as
        ' "|" followed by that path.
        Setup.btn_Delete.PerformClick()
        Setup.ListBox1.SelectedIndex = 0
        Setup.btn_Delete.PerformClick()
        Setup.btn_OK.PerformClick()
        Assert.Equal("|" & TestProgram.Media & "/b", AudioLibrary.GetScanDirsString())
        Assert.Equal(Setup.ListBox3.Items(0), App.AudioSettings.DeviceName)
        Assert.True(Setup.IsDisposed)
    End Sub

    <Fact>
    Public Sub Rec_ThatCannotWriteItsTake_SaysSo_AndTheTakesStillPlay()
        TestProgram.Start()
        Project.Test_AddVoiceFile(TestProgram.MakeSong("heard.wav", 3), 0)
        ' WorkPath points at a folder that was never made, so Rec cannot write its take.
        Project.WorkPath = TestProgram.Media & "/missing"
        Dim Answer As New MessageAnswer()
        frmPlayerOBJ.BtnRec.PerformClick()
        ' The failure comes up as a message box, and Rec is enabled again afterwards.
        Assert.True(Answer.Answered And frmPlayerOBJ.BtnRec.Enabled)
        frmPlayerOBJ.BtnPlay.PerformClick()
        TestProgram.Pump(0.5)
        ' The take added earlier still plays, giving a voice RMS between 1000 and 30000.
        Assert.InRange(Project.GetVoiceRMS(), 1000, 30000)
        frmPlayerOBJ.BtnStop.PerformClick()
    End Sub

    <Fact>
    Public Sub SavePrompt_KeepsTheProjectUntilItIsSaved_AndAsksWhenTheAutomaticSaveFails()
        TestProgram.Start()
        Project.Test_AddVoiceFile(TestProgram.MakeSong("unsaved.wav", 1), 0)
        Project.NewRecordingAdded = True
        Project.FileChanged = True
        Dim Kept As ProjectClass = Project
        ' Yes, then Cancel in the Save As dialog: New does not replace the project.
        Dim Yes As New MessageAnswer()
        Dim Cancel As New FileDialogAnswer("", "Cancel")
        frmPlayerOBJ.ToolStripButton1.PerformClick()
        Assert.Same(Kept, Project)

        ' A library song's project that cannot be saved where it was asks, and No drops it.
        Project.AudioLibrarySettings.IsDefaultProject = True
        Project.ProjectFilename = TestProgram.Media & "/missing/song.jsing project"
        Dim No As New MessageAnswer("No")
        frmPlayerOBJ.ToolStripButton1.PerformClick()
        Assert.True(No.Answered)
        Assert.NotSame(Kept, Project)
    End Sub

    <Fact>
    Public Sub SoloVoice_SilencesTheMusicWhilePlaying_AndUncheckingBringsItBack()
        TestProgram.Start()
        Project.MusicFile = TestProgram.MakeSong("solo.mp3", 6)
        frmPlayerOBJ.BtnPlay.PerformClick()
        TestProgram.Pump(0.4)
        Assert.InRange(Project.GetMusicRMS(), 1000, 30000)
        frmPlayerOBJ.CheckBox7.Checked = True
        frmPlayerOBJ.CheckBox6.Checked = True
        ' Checking CheckBox6 unchecks CheckBox7, so the two are never on together.
        Assert.False(frmPlayerOBJ.CheckBox7.Checked)
        TestProgram.Pump(0.4)
        ' With CheckBox6 on, the music RMS is 0 while playback goes on.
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
        ' Clear enables ToolStripButton6, which restores the one take; ToolStripButton7 then
        ' removes it again.
        Assert.True(frmPlayerOBJ.ToolStripButton6.Enabled)
        frmPlayerOBJ.ToolStripButton6.PerformClick()
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        frmPlayerOBJ.ToolStripButton7.PerformClick()
        Assert.Equal(0, Project.VoiceFileList.GetFileCollection.Count)
    End Sub

    <Fact>
    Public Sub BoostRadio_SetsTheVoiceGain()
        TestProgram.Start()
        ' RadioButton4 sets 6 dB on both the project and its player.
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
        ' The exported file must last at least the project's length and at most 0.6 s longer.
        Assert.InRange(UTIL_GetAudioFileLength(Target), Project.GetAudioLength(), Project.GetAudioLength() + 0.6)
    End Sub
End Class
