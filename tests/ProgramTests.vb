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
