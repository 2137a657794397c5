' Event handlers of the player window tie the transport buttons, the two timers, the position
' scroll bar and the effect and mix controls to the shared Project object and its Player.
' IsPlaying and IsRecording gate almost every handler. HScrollBar1 serves as both the timeline and
' the seek control, in the same units as Player.GetCurTime. HScrollBar1_LockCounter tells
' timer-driven moves apart from user seeks. ProjectEvents notifications refresh the labels, the
' take map and the undo buttons. SaveProject_Continue guards every action that would drop the
' current project (close, new, open, opening a library song) and may save it or ask the user
' first.
Imports System.Threading
Imports System.IO
Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the object assigned to this field raises the ProjectEvents_* handlers below.
    ''' </summary>
    Public WithEvents ProjectEvents As ProjectClass

    Private Sub frmPlayer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The transport is stopped before the save prompt, so the project it sees is no longer
        ' being played or recorded.
        If IsPlaying Or IsRecording Then
            BtnStop_Click(Nothing, Nothing)
            ' Lets pending window messages run before the prompt appears.
            Application.DoEvents()
        End If

        ' Cancelling the prompt cancels the close and keeps the window open.
        If SaveProject_Continue() = False Then
            e.Cancel = True
            Exit Sub
        End If

        ' From here on, errors are ignored so each teardown step is attempted and the form still
        ' closes.
        On Error Resume Next
        UnloadApp()
        ClosingApplicationFlag = True
        frmAudioLibraryOBJ.Close()

    End Sub

    Private Sub frmPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is stored in frmPlayerOBJ before Main runs, so code reached from Main can refer
        ' to it.
        frmPlayerOBJ = Me
        Main() 'Starts the app
        ' The first-run setup and library scan are deferred to TimerWelcome, after loading
        ' finishes.
        TimerWelcome.Enabled = True
    End Sub

    Public Sub Init()

        'Init app
        PbMicX1.MixerSelect = App.AudioSettings.DeviceN() - 1
        ' Moves the mixer's current volume and mute state into the slider and the checkbox.
        UpdateMicLevel()

        'Enable the mixer changes using very very ugly code, for windows
        'version below Vista
        Dim OSInfo As OperatingSystem
        OSInfo = Environment.OSVersion
        ' Major version 5 or lower is Windows XP and earlier, where the mixer control can be
        ' unlocked for changes.
        If OSInfo.Version.Major <= 5 Then
            PbMicX1.UnlockChanges()
        Else
            'Microsoft says that the Vista mixer requires restart (and doesn't react to the event)
            'hide this control to prevent misfunction
            TabControl1.TabPages.Remove(Me.TabPage5)
        End If

        ' The time display starts at position zero.
        TimeDisplay.Text = UTIL_GetTimeDisplay(0)

        Update_GlobalPresetsList()

    End Sub

    Private Sub TimerWelcome_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerWelcome.Tick
        ' Runs once after the start: Setup opens on the first run, then the library scan begins.
        TimerWelcome.Enabled = False
        If App.FirstTimeRun Then SettingsMenu_Click(Nothing, Nothing)
        frmAudioLibraryOBJ.ScanNewFiles()
    End Sub

    Private Sub UpdateMicLevel() Handles PbMicX1.MicVolumeChange, PbMicX1.MicMuteChange
        ' While set, the mic slider and mute handlers below skip writing back, so this refresh
        ' does not echo the values to the mixer.
        LockMicStatusChange = True
        ' Clamped so a mixer value above the slider's Maximum cannot raise an out-of-range error.
        HScrMicLevel.Value = UTIL_FixValue(PbMicX1.MicVolume, 0, HScrMicLevel.Maximum)
        ChkMicMute.Checked = (PbMicX1.MicMute = pbMicX.pb_MUTE_STATE.On)
        ' MicVolume is on a 0..65535 scale, so 32768 shows as 50%.
        Label16.Text = CInt(PbMicX1.MicVolume / 65535 * 100) & "%"
        LockMicStatusChange = False
    End Sub

    Private Sub HScrMicLevel_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrMicLevel.Scroll
        If LockMicStatusChange = False Then PbMicX1.MicVolume = HScrMicLevel.Value
    End Sub

    Private Sub ChkMicMute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkMicMute.CheckedChanged
        ' Maps the checkbox to the mixer's On/Off mute state.
        If LockMicStatusChange = False Then PbMicX1.MicMute = IIf(ChkMicMute.Checked, pbMicX.pb_MUTE_STATE.On, pbMicX.pb_MUTE_STATE.Off)
    End Sub

    Private Sub ProjectEvents_MusicFileChanged() Handles ProjectEvents.MusicFileChanged
        ' With no music file, the path, title and artist labels are cleared.
        If Project.MusicFile = "" Then
            LabelPath.Text = "File: "
            LabelSong1.Text = ""
            LabelArtist1.Text = ""
        Else
            LabelPath.Text = "File: " & Project.MusicFile

            ' Title and artist are read from the file's tags.
            Dim TagReader As New TagReaderClass(Project.MusicFile)
            LabelSong1.Text = TagReader.Title
            LabelArtist1.Text = TagReader.Artist
        End If

        ' A scroll bar lets the user reach only Maximum - LargeChange + 1, so LargeChange is added
        ' to let the thumb reach the end; for length 120 and LargeChange 10, Maximum is 130 and
        ' the top user value is 121.
        HScrollBar1.Maximum = Project.GetAudioLength() + HScrollBar1.LargeChange

        ' The take map's scale depends on Maximum, so it is repainted.
        PictureBoxRecMap.Refresh()
    End Sub

    Private Sub BtnRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRewind.Click
        ' Setting Value raises ValueChanged, which moves the stopped position or restarts playback
        ' at the new point.
        HScrollBar1.Value = 0
    End Sub

    Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
        ' Steps back 10 units, clamped to the range 0..Maximum.
        HScrollBar1.Value = UTIL_FixValue(HScrollBar1.Value - 10, 0, HScrollBar1.Maximum)
    End Sub

    Private Sub BtnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnForward.Click
        HScrollBar1.Value = UTIL_FixValue(HScrollBar1.Value + 10, 0, HScrollBar1.Maximum)
    End Sub

    Private Sub BtnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPlay.Click

        ' Ignored while any transport is active, so the player is never started twice.
        If IsPlaying Or IsRecording Then Exit Sub

        ' The order matters: prepare the player, seek to the scroll bar's position, then start.
        Project.Player.InitPlayback()
        Project.Player.Seek(HScrollBar1.Value)
        Project.Player.Play()

        IsPlaying = True
        ' The timers drive the time display, the position bar and the level meters for as long as
        ' playback runs.
        TimerPlayback.Enabled = True
        TimerRMSLevel.Enabled = True

    End Sub

    Private Sub BtnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStop.Click
        ' Also called with Nothing arguments from closing, recording, settings, export and song
        ' opening; it stops whichever mode is active and does nothing else when idle.
        If IsRecording Then
            Project.RecordStop()
            Project.ResetPlayerOBJ()
            Util_SetRecControlsStatus(True)
            ' Returns to the tab that BtnRec_Click saved before switching to the recording tab.
            TabControl1.SelectedTab = prevTabPage
        ElseIf IsPlaying Then
            Project.Player.Stop()
            Project.ResetPlayerOBJ()
        End If

        ' The timer keeps the scroll bar at the player's time, so the next Play or Rec starts
        ' where this one stopped.
        CurTimePos = HScrollBar1.Value

        IsPlaying = False
        IsRecording = False

        TimerPlayback.Enabled = False
        TimerRMSLevel.Enabled = False
    End Sub

    Private Sub TimerPlayback_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPlayback.Tick

        If IsPlaying Or IsRecording Then
            ' Both the display and the bar follow the player's current time on each tick.
            TimeDisplay.Text = UTIL_GetTimeDisplay(Project.Player.GetCurTime())

            ' The lock keeps ValueChanged from treating this timer update as a user seek, which
            ' would restart playback.
            HScrollBar1_Lock()
            HScrollBar1.Value = UTIL_FixValue(Project.Player.GetCurTime(), 0, HScrollBar1.Maximum)
            HScrollBar1_Unlock()

            If IsRecording = False Then
                ' Auto-stop at the end of the audio applies only to playback; a recording may run
                ' past the end of the music.
                If Project.Player.GetCurTime() > Project.GetAudioLength() Then
                    BtnStop_Click(Nothing, Nothing)
                End If
            End If
        Else
            ' With neither flag set, the timers switch themselves off.
            TimerPlayback.Enabled = False
            TimerRMSLevel.Enabled = False
        End If

    End Sub

    Private Sub TimerRMSLevel_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRMSLevel.Tick
        ' -100..0 dB onto the meters' 0..400 scale.
        Dim VoiceRMS As Integer = Project.GetVoiceRMS()
        Dim MusicRMS As Integer = Project.GetMusicRMS()
        ' For example, -40 dB maps to (-40 + 100) * 4 = 240; anything at or below -100 dB clamps
        ' to 0, and anything at or above 0 dB clamps to 400.
        VuMeterVoice.Value = UTIL_FixValue((Get_dB_From_int16RMS(VoiceRMS, VoiceRMS) + 100) * 4, 0, 400)
        VuMeterMusic.Value = UTIL_FixValue((Get_dB_From_int16RMS(MusicRMS, MusicRMS) + 100) * 4, 0, 400)
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        ' Scroll fires while the thumb is dragged, so the display follows the thumb; during timer
        ' updates the timer sets the text itself.
        If HScrollBar1_LockCounter = 0 Then
            TimeDisplay.Text = UTIL_GetTimeDisplay(HScrollBar1.Value)
        End If
    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        ' Only user moves count, and none while recording: during playback the player is rebuilt
        ' and restarted at the new position, and while stopped only CurTimePos and the display
        ' change.
        If HScrollBar1_LockCounter = 0 AndAlso IsRecording = False Then
            If IsPlaying Then
                Project.Player.Stop()
                Project.ResetPlayerOBJ()

                Project.Player.InitPlayback()
                Project.Player.Seek(HScrollBar1.Value)
                Project.Player.Play()
            Else
                CurTimePos = HScrollBar1.Value
                TimeDisplay.Text = UTIL_GetTimeDisplay(CurTimePos)
            End If
        End If
    End Sub

    Private Sub HScrollBar1_Lock()
        ' A counter rather than a flag, so nested lock/unlock pairs leave the bar locked until the
        ' outermost unlock.
        HScrollBar1_LockCounter += 1
    End Sub

    Private Sub HScrollBar1_Unlock()
        HScrollBar1_LockCounter -= 1
        ' An extra unlock cannot drive the counter negative, which would block every later user
        ' seek.
        If HScrollBar1_LockCounter < 0 Then HScrollBar1_LockCounter = 0
    End Sub

    Private Sub PictureBoxRecMap_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxRecMap.Paint
        ' Each take is a bar from its StartTime over its Length, on the position bar's scale.
        Dim Scale As Double = PictureBoxRecMap.ClientSize.Width / (HScrollBar1.Maximum - HScrollBar1.LargeChange + 1)
        For Each VFile As VoiceFileClass In Project.VoiceFileList.GetFileCollection
            ' At that scale, a take at 20 lasting 5 is drawn from x 50 and is 12 pixels wide;
            ' Math.Max keeps very short takes visible as one pixel.
            e.Graphics.FillRectangle(Brushes.Red, CInt(VFile.StartTime * Scale), 0, Math.Max(1, CInt(VFile.Length * Scale)), PictureBoxRecMap.ClientSize.Height)
        Next
    End Sub

    Private Sub BtnRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRec.Click
        Dim timetemp As Double

        ' The current tab is saved so BtnStop_Click can return to it when recording ends.
        prevTabPage = TabControl1.SelectedTab
        TabControl1.SelectedTab = TabPage4

        If IsPlaying Then
            ' The player time is read before BtnStop_Click, which overwrites CurTimePos with the
            ' scroll bar's value, so the take starts exactly where playback was.
            timetemp = Project.Player.GetCurTime()
            BtnStop_Click(Me, Nothing)
            CurTimePos = timetemp
        End If

        ' The transport and seek controls are disabled for the whole take, leaving only Stop
        ' usable.
        Util_SetRecControlsStatus(False)
        TimerPlayback.Enabled = True
        TimerRMSLevel.Enabled = True

        ' On failure, RecordInitErrorMsg is shown and the controls and timers set just above are
        ' restored.
        If Project.RecordStart(CurTimePos) Then
            IsRecording = True
        Else
            MsgBox(Project.RecordInitErrorMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Error")
            Util_SetRecControlsStatus(True)
            TimerPlayback.Enabled = False
            TimerRMSLevel.Enabled = False
        End If

    End Sub

    Private Sub Util_SetRecControlsStatus(ByVal Enabled As Boolean)
        ' BtnStop is not in this list, so it stays usable while recording.
        BtnRec.Enabled = Enabled
        BtnForward.Enabled = Enabled
        BtnRewind.Enabled = Enabled
        BtnBack.Enabled = Enabled
        BtnPlay.Enabled = Enabled
        HScrollBar1.Enabled = Enabled
    End Sub

    Public Sub VoiceFX_UpdateControls()
        ' Copies the project's voice effect settings into the controls; setting a scroll bar's
        ' Value in code does not raise its Scroll handler, so those values are not written back.
        ChkDelay.Checked = Project.VoiceFX.Delay.Enabled
        HScrDelayTime.Value = Project.VoiceFX.Delay.sfLeftDelay
        HScrDelayMix.Value = Project.VoiceFX.Delay.sfWetDryMix

        ChkReverb.Checked = Project.VoiceFX.Reverb.Enabled
        HScrReverbSize.Value = Project.VoiceFX.Reverb.sfReverbTime
        HScrReverbMix.Value = Project.VoiceFX.Reverb.sfReverbMix

        ChkBassReduction.Checked = Project.VoiceFX.BassReduction.Enabled
        HScrBassIntensity.Value = Project.VoiceFX.BassReduction.sfGain

        ChkEQ.Checked = Project.VoiceFX.EQ.Enabled
        ComboEQPreset.Text = Project.VoiceFX.EQ.sPresetName
        HScrEQIntensity.Value = Project.VoiceFX.EQ.sLevel

        ' The vertical bar is inverted so its top means 100; a level of 80 puts the thumb at 20.
        VScrVoiceLevel.Value = 100 - Project.VoiceLevel

        Dim tempValue As Integer = Project.VoiceGainDB
        Dim temp
        ' Checks the first radio button in GroupBox6 whose Tag equals the gain in dB; if none
        ' matches, the selection is left as it is.
        For Each temp In GroupBox6.Controls
            If TypeOf (temp) Is RadioButton Then
                If temp.Tag = tempValue Then
                    temp.Checked = True
                    Exit For
                End If
            End If
        Next
    End Sub

    Public Sub MusicFX_UpdateControls()
        ' Same as the voice version for the music EQ preset, voice removal and the inverted music
        ' level.
        ComboMusicEQ.Text = Project.MusicFX.EQ.sPresetName
        HScrVoiceRemoval.Value = Project.MusicFX.VoiceReduction.sFactor
        VScrMusicLevel.Value = 100 - Project.MusicLevel
    End Sub

    Private Sub HScrDelayTime_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayTime.Scroll
        ' Right delay always follows left, so the delay stays symmetric.
        Project.VoiceFX.Delay.sfLeftDelay = HScrDelayTime.Value
        Project.VoiceFX.Delay.sfRightDelay = Project.VoiceFX.Delay.sfLeftDelay
        ' Live effects are updated only during playback; otherwise the new value is simply stored
        ' on the project.
        If IsPlaying Then
            Project.VoiceFX.Delay.UpdateFXSettings()
        End If
        ' Marks the project as unsaved, so SaveProject_Continue will save it or prompt.
        Project.FileChanged = True
    End Sub

    Private Sub HScrDelayMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayMix.Scroll
        Project.VoiceFX.Delay.sfWetDryMix = HScrDelayMix.Value
        If IsPlaying Then
            Project.VoiceFX.Delay.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub


    Private Sub HScrReverbSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbSize.Scroll
        Project.VoiceFX.Reverb.sfReverbTime = HScrReverbSize.Value
        If IsPlaying Then
            Project.VoiceFX.Reverb.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub HScrReverbMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbMix.Scroll
        Project.VoiceFX.Reverb.sfReverbMix = HScrReverbMix.Value
        If IsPlaying Then
            Project.VoiceFX.Reverb.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub HScrBassIntensity_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrBassIntensity.Scroll
        Project.VoiceFX.BassReduction.sfGain = HScrBassIntensity.Value
        If IsPlaying Then
            Project.VoiceFX.BassReduction.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub HScrEQIntensity_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrEQIntensity.Scroll
        Project.VoiceFX.EQ.sLevel = HScrEQIntensity.Value
        If IsPlaying Then
            Project.VoiceFX.EQ.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub ComboEQPreset_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboEQPreset.SelectedIndexChanged
        Project.VoiceFX.EQ.sPresetName = ComboEQPreset.SelectedItem
        If IsPlaying Then
            Project.VoiceFX.EQ.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub ChkDelay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDelay.CheckedChanged
        ' Switching an effect on or off restarts the effect chain with StreamRestartFX, whereas
        ' slider changes only update settings.
        Project.VoiceFX.Delay.Enabled = ChkDelay.Checked
        Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkReverb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkReverb.CheckedChanged
        Project.VoiceFX.Reverb.Enabled = ChkReverb.Checked
        Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkBassReduction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkBassReduction.CheckedChanged
        Project.VoiceFX.BassReduction.Enabled = ChkBassReduction.Checked
        Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkEQ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkEQ.CheckedChanged
        Project.VoiceFX.EQ.Enabled = ChkEQ.Checked
        Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ProjectEvents_UndoRedo_Action() Handles ProjectEvents.UndoRedo_Action
        ' An undo or redo can add or remove takes, so both the buttons and the timeline are
        ' refreshed.
        UpdateUndoRedo()
        ProjectEvents_VoiceFileListChanged()
    End Sub

    Private Sub ProjectEvents_UndoUpdated() Handles ProjectEvents.UndoUpdated
        UpdateUndoRedo()
    End Sub

    Private Sub ProjectEvents_VoiceFileListChanged() Handles ProjectEvents.VoiceFileListChanged
        ' LargeChange is a third of the audio length, clamped to 1..10: a length of 12 gives 4 and
        ' Maximum 16; a length of 90 gives 10 and Maximum 100; a length of 0 gives 1 and Maximum
        ' 1.
        HScrollBar1.LargeChange = UTIL_FixValue(Project.GetAudioLength() / 3, 1, 10)
        HScrollBar1.Maximum = Project.GetAudioLength() + HScrollBar1.LargeChange
        PictureBoxRecMap.Refresh()
    End Sub

    Private Sub HScrVoiceRemoval_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrVoiceRemoval.Scroll
        Project.MusicFX.VoiceReduction.sFactor = HScrVoiceRemoval.Value
        ' Unlike the other effect handlers, this one pushes the setting whether or not playback is
        ' running.
        Project.MusicFX.VoiceReduction.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub VScrMusicLevel_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrMusicLevel.Scroll
        ' Inverts the vertical bar: a thumb at 30 sets a level of 70.
        Project.MusicLevel = 100 - UTIL_FixValue(VScrMusicLevel.Value, 0, 100)
        Project.FileChanged = True
    End Sub


    Private Sub VScrVoiceLevel_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrVoiceLevel.Scroll
        Project.VoiceLevel = 100 - UTIL_FixValue(VScrVoiceLevel.Value, 0, 100)
        Project.FileChanged = True
    End Sub

    Private Sub CheckBoxSolo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged, CheckBox7.CheckedChanged
        If LockSoloCheckbox Then Exit Sub
        ' Checking one solo box unchecks the other.
        LockSoloCheckbox = True
        If sender Is CheckBox6 And CheckBox6.Checked Then CheckBox7.Checked = False
        If sender Is CheckBox7 And CheckBox7.Checked Then CheckBox6.Checked = False
        LockSoloCheckbox = False

        ' If neither box is checked, solo is turned off.
        If CheckBox6.Checked Then
            Project.SoloChannel(ProjectClass.SoloChannelPar_ENUM.Voice)
        ElseIf CheckBox7.Checked Then
            Project.SoloChannel(ProjectClass.SoloChannelPar_ENUM.Music)
        Else
            Project.SoloChannel(ProjectClass.SoloChannelPar_ENUM.None)
        End If
    End Sub

    Private Sub RadioButtonBoost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click, RadioButton2.Click, RadioButton3.Click, RadioButton4.Click, RadioButton5.Click, RadioButton6.Click, RadioButton7.Click
        ' The clicked button's Tag is the voice gain in dB.
        Project.VoiceGainDB = CInt(sender.Tag)
        Project.FileChanged = True
    End Sub

    Private Sub TrkBarVolume_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkBarVolume.Scroll
        ' The volume is stored both module-wide and on the current project.
        ProjectModule.MainVolume = TrkBarVolume.Value
        Project.MainLevel = ProjectModule.MainVolume
    End Sub

    Private Sub ComboMusicEQ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMusicEQ.SelectedIndexChanged
        Project.MusicFX.EQ.sPresetName = ComboMusicEQ.SelectedItem
        If IsPlaying Then
            Project.MusicFX.EQ.UpdateFXSettings()
        End If
        Project.FileChanged = True
    End Sub

    Private Sub Button_New(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' A new project is created only when SaveProject_Continue allows dropping the current one.
        If SaveProject_Continue() = True Then
            CreateNewProject()
        End If
    End Sub

    Private Sub Button_Save(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick
        ' A project with no file name yet goes through Save As.
        If Project.ProjectFilename = "" Then
            Button_SaveAs(Nothing, Nothing)
        Else
            If SaveProject(Project.ProjectFilename) = False Then
                MsgBox("Error saving file", MsgBoxStyle.Critical, Nothing)
            End If
        End If
    End Sub

    Private Sub Button_SaveAs(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveFileDialog1.Title = "Save As..."
        SaveFileDialog1.AddExtension = True
        ' DefaultExt must be given without the leading dot, while the filter pattern keeps it.
        SaveFileDialog1.DefaultExt = Replace(ProjectsExtension, ".", "")
        SaveFileDialog1.Filter = "Just sing project" & "|*" & ProjectsExtension
        ' Reset before showing, because FileName keeps its old value after a Cancel; only FileOk
        ' sets this flag, so only a confirmed dialog is acted on.
        SaveFileDialog1_OkPressed = False
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.ShowDialog()

        If SaveFileDialog1.FileName <> "" And SaveFileDialog1_OkPressed = True Then
            If SaveProject(SaveFileDialog1.FileName) = False Then
                MsgBox("Error saving file", MsgBoxStyle.Critical, Nothing)
            End If
        End If
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        SaveFileDialog1_OkPressed = True
    End Sub

    Private Sub Button_Open(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        If SaveProject_Continue() = True Then

            OpenFileDialog1.AddExtension = True
            OpenFileDialog1.DefaultExt = Replace(ProjectsExtension, ".", "")
            ' The open filter uses ProjectsExtensionOPEN, while the default extension comes from
            ' ProjectsExtension.
            OpenFileDialog1.Filter = "Just sing project" & "|*" & ProjectsExtensionOPEN
            OpenFileDialog1_OkPressed = False
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.ShowDialog()

            If OpenFileDialog1.FileName <> "" And OpenFileDialog1_OkPressed = True Then
                If LoadProject(OpenFileDialog1.FileName) = False Then
                    MsgBox("Error loading file", MsgBoxStyle.Critical, Nothing)
                End If
            End If

        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        OpenFileDialog1_OkPressed = True
    End Sub

    ''' <summary>
    ''' Returns False when the user picks Cancel, or picks Yes and the project is not saved (the
    ''' save dialog cancelled or the save failed), which aborts the close, new or open in progress.
    ''' </summary>
    Private Function SaveProject_Continue() As Boolean
        ' A default project with no file name but with music: it is saved silently under the
        ' default project name only if a recording was added; if no name comes back or the save
        ' fails, it stops being a default project and falls through to the normal prompt.
        If Project.AudioLibrarySettings.IsDefaultProject And Project.ProjectFilename = "" And Project.MusicFile <> "" Then
            'The project was blind created and then user opened a file 
            'this is an option to make a project from a default project
            If Project.NewRecordingAdded = True Then
                Dim tempName As String = GetDefaultProjectName(Project.MusicFile)
                If tempName <> "" Then
                    If SaveProject(tempName) Then
                        Try
                            Dim tempObj As AudioLibraryFileHolder
                            ' The library entry is looked up by the music file's path; a failed
                            ' lookup is ignored, since the project is already saved.
                            tempObj = AudioLibrary.AudioFilesList(Project.MusicFile)
                            ' Only the file name is stored; OpenLibrarySong joins it back onto
                            ' DefaultProjectPath.
                            tempObj.DefaultProjectName = Path.GetFileName(tempName)
                        Catch ex As Exception
                        End Try
                    Else
                        ' Clearing the flag makes later calls treat this as an ordinary project,
                        ' so the prompt's Save goes through Save As.
                        Project.AudioLibrarySettings.IsDefaultProject = False
                        GoTo nerror
                    End If
                Else
                    Project.AudioLibrarySettings.IsDefaultProject = False
                    GoTo nerror
                End If
            Else
                'no representation to default project (nothing to save)
            End If

            Return True
        ElseIf Project.AudioLibrarySettings.IsDefaultProject And Project.ProjectFilename <> "" Then
            'No need to ask user to do anything, unless the save fails: then the prompt below asks
            If Project.FileChanged AndAlso Not SaveProject(Project.ProjectFilename) Then GoTo nerror
            Return True
        End If

nerror:
        ' A named project counts as unsaved when FileChanged is set, an unnamed one when a
        ' recording was added; otherwise no prompt is shown.
        If Project.ProjectFilename <> "" Then
            If Project.FileChanged = False Then GoTo Finished
        Else
            If Project.NewRecordingAdded = False Then GoTo Finished
        End If

        'User needs to confirm here
        Select Case MsgBox("The project has changed, save changes ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, Nothing)
            Case MsgBoxResult.Yes
                Button_Save(Nothing, Nothing)
                ' Success is judged by FileChanged being clear after the save attempt.
                Return Not Project.FileChanged
            Case MsgBoxResult.No
                'do nothing
                Return True
            Case MsgBoxResult.Cancel
                Return False
        End Select

Finished:
        Return True
    End Function

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Reuses the project open dialog with a music filter; the second filter entry allows any
        ' file.
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "*.mp3;*.wma;*.wav;*.ogg"
        OpenFileDialog1.Filter = "Music files|*.mp3;*.wma;*.wav;*.ogg" & "|All files|*.*"
        OpenFileDialog1_OkPressed = False
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.ShowDialog()

        If OpenFileDialog1.FileName <> "" And OpenFileDialog1_OkPressed = True Then
            ' Only a confirmed choice replaces the music file and marks the project changed.
            Project.MusicFile = OpenFileDialog1.FileName
            Project.FileChanged = True
        End If
    End Sub

    Private Sub ShowLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLibraryToolStripMenuItem.Click
        ' The library window is only shown, not recreated; FormClosing closes it.
        frmAudioLibraryOBJ.Visible = True
    End Sub

    ''' <summary>
    ''' Opens a library song: its default project when DefaultProjectName names a project file in
    ''' DefaultProjectPath, else a new default project with the song.
    ''' </summary>
    Public Sub OpenLibrarySong(ByVal FilePath As String)
        ' Any playback or recording is stopped before the current project may be replaced.
        If IsPlaying Or IsRecording Then
            BtnStop_Click(Nothing, Nothing)
        End If
        If SaveProject_Continue() = False Then Exit Sub

        Dim Song As AudioLibraryFileHolder = AudioLibrary.AudioFilesList(FilePath)
        ' The path is always built, but it is checked with Dir only when a name is set; if loading
        ' it fails, a new default project is created instead.
        Dim ProjectFile As String = UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & Song.DefaultProjectName
        If Song.DefaultProjectName <> "" AndAlso Dir(ProjectFile, FileAttribute.Normal) <> "" Then
            If LoadProject(ProjectFile) Then Exit Sub
        End If
        CreateNewProject()
        Project.MusicFile = FilePath
        ' The flag is set after MusicFile, so SaveProject_Continue later saves this project under
        ' the song's default name.
        Project.AudioLibrarySettings.IsDefaultProject = True
    End Sub

    Private Sub SettingsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        If IsPlaying Or IsRecording Then
            BtnStop_Click(Nothing, Nothing)
        End If
        ' A new settings form is created on each call and shown as owned by this window.
        frmConfigOBJ = New frmConfig
        frmConfigOBJ.Show(Me)
    End Sub

    Public Sub UpdateUndoRedo()
        ' Each button is enabled only while its history holds at least one step.
        ToolStripButton6.Enabled = Project.UndoCount > 0
        ToolStripButton7.Enabled = Project.RedoCount > 0
    End Sub

    Private Sub BtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        Project.Undo()
    End Sub

    Private Sub BtnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Project.Redo()
    End Sub

    Private Sub ClearRecordedData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearRecordedDataToolStripMenuItem.Click
        Project.ClearRecordedData()
    End Sub

    Private Sub BtnExportWMA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' A second click while an export runs cancels it.
        If ExportDialogShown Then
            Project.CancelExport = True
            Exit Sub
        End If
        If IsPlaying Or IsRecording Then
            BtnStop_Click(Nothing, Nothing)
        End If

        SaveFileDialog1.Title = "Export to WMA"
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "wma"
        SaveFileDialog1.Filter = "Windows Media Audio" & "|*.wma"
        SaveFileDialog1_OkPressed = False
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.ShowDialog()

        If SaveFileDialog1.FileName <> "" And SaveFileDialog1_OkPressed = True Then
            ' The flag stays set for the length of the export, so a click reaching this handler
            ' meanwhile cancels the export instead of starting another; it is cleared afterwards
            ' whether the export succeeded or failed.
            ExportDialogShown = True
            If Project.ExportToWMA(SaveFileDialog1.FileName) = False Then
                MsgBox("Error exporting file", MsgBoxStyle.Critical, Nothing)
            End If
            ExportDialogShown = False
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        MsgBox("Open a song in File information, press Rec to sing over it and Stop to end the take." & vbCrLf & _
               "Voice FX and Mix change how the takes and the music sound; Wma exports the mix.", MsgBoxStyle.Information, "Help")
    End Sub

    Private Sub About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox(My.Application.Info.Title & " " & My.Application.Info.Version.ToString, MsgBoxStyle.Information, "About")
    End Sub

    Private Sub Update_GlobalPresetsList()
        Dim Filenames As ObjectModel.ReadOnlyCollection(Of String)
        Dim presetpath As String = UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath)

        ' If the presets folder does not exist, the list is left unchanged.
        If Dir(presetpath, FileAttribute.Directory) <> "" Then
            Filenames = My.Computer.FileSystem.GetFiles(presetpath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

            ComboGlobalPresets.Items.Clear()

            Dim Filename As String
            For Each Filename In Filenames
                ' Presets are listed by file name without the .xml extension.
                ComboGlobalPresets.Items.Add(System.IO.Path.GetFileNameWithoutExtension(Filename))
            Next
        End If

    End Sub

    Private Sub SaveGlobalPreset(ByVal PresetName As String)
        ' The preset is written as GlobalPresetsPath\name.xml; on success the list is reloaded and
        ' the new name selected.
        If Project.VoiceFX.SaveSettingsToFile(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath) & "\" & PresetName & ".xml") Then
            Update_GlobalPresetsList()
            ComboGlobalPresets.Text = PresetName
        Else
            MsgBox("Error saving preset")
        End If
    End Sub

    Private Sub LoadGlobalPreset(ByVal PresetName As String)
        Dim tempfilename As String = UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath) & "\" & PresetName & ".xml"

        ' Dir returns an empty string when the file does not exist.
        If Dir(tempfilename, FileAttribute.Normal) = "" Then
            MsgBox("Invalid file")
        Else
            ' Loading a preset changes the project's voice effects, so it is marked unsaved.
            If Project.LoadGlobalPreset(tempfilename) Then
                Project.FileChanged = True
            Else
                MsgBox("Error loading preset")
            End If
        End If
    End Sub

    Private Sub ProjectEvents_VoiceFXChanged() Handles ProjectEvents.VoiceFXChanged
        VoiceFX_UpdateControls()
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' The name is trimmed, and a blank name does nothing.
        Dim temp As String = Trim(ComboGlobalPresets.Text)
        If temp <> "" Then LoadGlobalPreset(temp)
    End Sub

    Private Sub ToolStripSplitButton2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton2.ButtonClick
        Dim temp As String = Trim(ComboGlobalPresets.Text)
        If temp <> "" Then SaveGlobalPreset(temp)
    End Sub

    Private Sub SaveAsNewPresetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsNewPresetToolStripMenuItem.Click
        ' InputBox returns an empty string on Cancel, so cancelling saves nothing.
        Dim temp = Trim(InputBox("Please insert the preset name:", "Save preset", "New preset"))
        If temp <> "" Then SaveGlobalPreset(temp)
    End Sub

End Class
