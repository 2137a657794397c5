''' <summary>Voice and music effects: presets, settings kept in files and projects, and what they do to the mix.</summary>
Public Class FXTests

    <Fact>
    Public Sub VoiceFX_SurviveAPresetFile_AndAProjectKeepsBothEffectSetsAndLevels()
        ' Start gives a fresh program and Project, so every effect value below begins from a new
        ' project's defaults.
        TestProgram.Start()
        With Project.VoiceFX
            .Delay.Enabled = True : .Delay.sfLeftDelay = 700 : .Delay.sfWetDryMix = 40
            .Reverb.sfReverbTime = 2500 : .Reverb.sfReverbMix = -20
            .BassReduction.Enabled = True : .BassReduction.sfGain = -9
            .EQ.Enabled = True : .EQ.sPresetName = "bright.xml" : .EQ.sLevel = 5
        End With
        Dim Preset As String = TestProgram.Media & "/preset.xml"
        Assert.True(Project.VoiceFX.SaveSettingsToFile(Preset))
        Dim Loaded As New FXCollectionClass
        Assert.True(Loaded.LoadSettingsFromFile(Preset))
        Assert.True(Loaded.Delay.Enabled)
        ' Only the left delay was set to 700, yet the loaded right delay is expected to read 700
        ' as well.
        Assert.Equal(700.0F, Loaded.Delay.sfRightDelay)
        Assert.Equal(40.0F, Loaded.Delay.sfWetDryMix)
        ' Reverb was never enabled, so its time of 2500 must come back even though the effect
        ' stays off.
        Assert.False(Loaded.Reverb.Enabled)
        Assert.Equal(2500.0F, Loaded.Reverb.sfReverbTime)
        Assert.Equal(-9.0F, Loaded.BassReduction.sfGain)
        Assert.Equal("bright.xml", Loaded.EQ.sPresetName)
        Assert.Equal(5, Loaded.EQ.sLevel)
        ' A preset file that does not exist makes loading return False.
        Assert.False(Loaded.LoadSettingsFromFile(Preset & ".missing"))

        Project.MusicFX.VoiceReduction.sFactor = 60
        Project.MusicFX.EQ.sPresetName = "bass.xml"
        Project.MusicLevel = 70
        Project.VoiceLevel = 80
        Project.VoiceGainDB = 4
        Dim FileName As String = TestProgram.Home & "/fx.jsing project"
        Assert.True(SaveProject(FileName))
        ' CreateNewProject between save and load makes the reloaded file, not the values still in
        ' memory, answer the asserts.
        CreateNewProject()
        Assert.True(LoadProject(FileName))
        Assert.Equal(-9.0F, Project.VoiceFX.BassReduction.sfGain)
        Assert.Equal(700.0F, Project.VoiceFX.Delay.sfLeftDelay)
        Assert.Equal(60, Project.MusicFX.VoiceReduction.sFactor)
        Assert.Equal("bass.xml", Project.MusicFX.EQ.sPresetName)
        Assert.Equal(70, Project.MusicLevel)
        Assert.Equal(80, Project.VoiceLevel)
        Assert.Equal(4, Project.VoiceGainDB)
        ' Loading also puts the music EQ preset name into the player form's combo box.
        Assert.Equal("bass.xml", frmPlayerOBJ.ComboMusicEQ.Text)
    End Sub

    <Fact>
    Public Sub PresetsList_IsTheEmptyPresetThenTheShippedPresetsOfItsType()
        Dim EQ As New FXEQClass
        ' An EQ of the default type lists the empty preset first, then "bright.xml"; switching it
        ' to Music swaps in "bass.xml".
        Assert.Equal({FXEQClass.EmptyPresetName, "bright.xml"}, EQ.GetFXPresetsList().Cast(Of String))
        EQ.EQType = FXEQClass.EQTypeEnum.Music
        Assert.Equal({FXEQClass.EmptyPresetName, "bass.xml"}, EQ.GetFXPresetsList().Cast(Of String))
    End Sub

    Private Function ExportMix(ByVal Setup As Action(Of ProjectClass)) As Short()
        Dim Mix As New ProjectClass
        ' 3 s of an 80 Hz sine at a quarter volume lies under a 1 s take placed at 0 s, so after 1
        ' s only the music and any delay tail remain.
        Mix.MusicFile = TestProgram.MakeSong("quiet.wav", 3, "sine=frequency=80", Filter:="volume=0.25")
        Mix.Test_AddVoiceFile(TestProgram.MakeSong("take3.wav", 1), 0)
        Setup(Mix)
        Dim Target As String = TestProgram.Media & "/fx.wma"
        Mix.ExportToWMA(Target)
        Return TestProgram.ReadSamples(Target)
    End Function

    <Fact>
    Public Sub Delay_SoundsAfterTheTakeEnds_AndMusicEQChangesTheMusic()
        ' A do-nothing setup gives the plain mix that the other two exports are divided by.
        Dim Plain() As Short = ExportMix(Sub(p) Return)
        Dim Delayed() As Short = ExportMix(Sub(p) p.VoiceFX.Delay.Enabled = True)
        Dim Equalized() As Short = ExportMix(Sub(p) p.MusicFX.EQ.sPresetName = "bass.xml")

        ' At 88200 samples per second, 1.05 to 1.25 s is samples 92610 to 110249, just after the
        ' take ends; the delay must raise their RMS at least 1.5 times.
        Assert.InRange(TestProgram.RMS(Delayed, 1.05, 1.25) / TestProgram.RMS(Plain, 1.05, 1.25), 1.5, 100)
        ' From 1.5 to 2.5 s only the 80 Hz music sounds, so the bass preset must lift its RMS
        ' between 1.5 and 10 times.
        Assert.InRange(TestProgram.RMS(Equalized, 1.5, 2.5) / TestProgram.RMS(Plain, 1.5, 2.5), 1.5, 10)
    End Sub
End Class
