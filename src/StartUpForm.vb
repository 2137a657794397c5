' A hidden form whose buttons and check boxes drive the audio classes directly: single-file
' playback with switchable effects, a mixed voice-file player, a push player, a recorder, project
' save and load, and file scans. Three fields carry state between handlers. mPlayer is created by
' Button1 and used by Button8 and the effect check boxes. vpObj is created by Button2 and stopped
' by Button3. recorder is created by Button4, stopped by Button6 and polled by Timer1. FX lives as
' long as the form, so effect flags set before Button1 runs stay in place when it applies them.
Imports System.Runtime.InteropServices

Public Class StartUpForm

    Dim recorder As RecorderClass
    Dim vpObj As VoiceFilesPlayerClass
    Dim mPlayer As PlayerClass


    ''' <summary>
    ''' Each check box flips one flag on this shared collection and then calls StreamRestartFX.
    ''' Button1 attaches the collection to a player's mix handle with StreamApplyFX.
    ''' </summary>
    Dim FX As New FXCollectionClass

    Private Sub StartUpForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub StartUpForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hiding the form here means it only appears if other code shows it.
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Order matters here: the player is built with an empty voice list, voice-file playback is
    ''' turned off, and InitPlayback runs before Seek and Play. FX are applied to BassMixHandle only
    ''' after Play has started.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        mPlayer = New PlayerClass("D:\Temp\ClassTest\base.mp3", New VoiceFilesListClass)
        mPlayer.PlayVoiceFiles = False
        mPlayer.InitPlayback()

        mPlayer.Seek(40)

        mPlayer.Play()
        FX.StreamApplyFX(mPlayer.BassMixHandle)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' vpObj is set only by Button2; before that there is nothing to stop.
        If vpObj IsNot Nothing Then vpObj.Stop()
    End Sub

    ''' <summary>
    ''' Four recordings are queued with second arguments 0, 5, 11 and 10, so the list gets them out
    ''' of that numeric order.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim vListObj As New VoiceFilesListClass
        Dim plClock As New PlayerClockClass

        Dim vp1 As VoiceFilesPlayerClass

        ' The mixer runs at the device frequency with 2 output channels. BASS returns 0 from this
        ' call on failure.
        Dim mixerHandle As Integer = BassMix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASSFlag.BASS_DEFAULT)

        Dim rev As New FXReverbClass

        vListObj.AddRecording("D:\Temp\ClassTest\base.mp3", 0, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\4.mp3", 5, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\base2.mp3", 11, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\2.mp3", 10, -1)

        vpObj = New VoiceFilesPlayerClass(vListObj)
        vpObj.InitPlayback()

        vpObj.Seek(0)

        ' InitPlayback must run first because BassMixHandle is read here to add the voice player's
        ' stream as a mixer source.
        BassMix.BASS_Mixer_StreamAddChannel(mixerHandle, vpObj.BassMixHandle, 0)

        ' A second argument of 0 starts the mixer without restarting it from the beginning.
        BASS_ChannelPlay(mixerHandle, 0)

        ' A new clock is assigned and reset just before Play, so the clock counts from the moment
        ' playback starts.
        vpObj.wClock = plClock
        vpObj.wClock.Reset()
        vpObj.Play()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.recorder = New RecorderClass("d:\temp\output.wma", App.AudioSettings.DeviceFreq, 2, -1)

        ' On failure the handler shows the error and returns before Timer1 is enabled, so the
        ' timer polls only a recorder that initialised.
        If Me.recorder.InitRecording = False Then
            MsgBox(Me.recorder.GetInitError, MsgBoxStyle.OkOnly, "Error initializing recorder")
            Exit Sub
        End If

        Timer1.Enabled = True
        Me.recorder.Start()
    End Sub

    ''' <summary>
    ''' Declares kernel32's RtlFillMemory, which sets Length bytes starting at Destination to Fill.
    ''' Here the address is passed as a 32-bit integer.
    ''' </summary>
    Declare Sub FillMemory Lib "kernel32.dll" Alias "RtlFillMemory" (ByVal Destination As Integer, ByVal Length As Integer, ByVal Fill As Byte)
    ''' <summary>
    ''' The round trip copies 1000 zero bytes into a 4000-byte unmanaged block, fills them with 30,
    ''' and copies them back. ReDim(1000) gives 1001 elements, so indices 0 to 999 end as 30 and
    ''' index 1000 stays 0.
    ''' </summary>
    Private Sub MarshalTest(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim byteBuffer() As Byte
        Dim memPtr As IntPtr


        ReDim byteBuffer(1000)

        memPtr = Marshal.AllocHGlobal(4000)

        Marshal.Copy(byteBuffer, 0, memPtr, 1000)
        FillMemory(memPtr.ToInt32, 1000, 30)
        Marshal.Copy(memPtr, byteBuffer, 0, 1000)

        ' AllocHGlobal memory is outside the garbage collector, so it is released explicitly here.
        Marshal.FreeHGlobal(memPtr)

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Button4 creates the recorder; before that there is nothing to stop.
        If Me.recorder IsNot Nothing Then Me.recorder.Stop()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Str puts a leading space before non-negative numbers, so a count of 42 shows as " 42".
        Me.Text = Str(Me.recorder.RecorderThreadCOUNTER)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim FXEQ As New FXEQClass
        Dim col As Collection

        ' The preset list goes into a local that is dropped when the handler returns.
        col = FXEQ.GetFXPresetsList
    End Sub

    ''' <summary>
    ''' The handler sets the flag, then restarts the whole effect chain so the change takes effect
    ''' on the running stream.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Dim cb As CheckBox

        cb = sender

        ' mPlayer stays Nothing until Button1 runs; until then the effect check boxes and Button8
        ' do nothing.
        If Me.mPlayer IsNot Nothing AndAlso Me.mPlayer.BassMixHandle <> 0 Then
            If cb.Checked Then
                Me.FX.Reverb.Enabled = True
                Me.FX.StreamRestartFX()
            Else
                Me.FX.Reverb.Enabled = False
                Me.FX.StreamRestartFX()
            End If
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mPlayer IsNot Nothing Then mPlayer.Stop()
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Dim cb As CheckBox

        cb = sender

        If Me.mPlayer IsNot Nothing AndAlso Me.mPlayer.BassMixHandle <> 0 Then
            If cb.Checked Then
                Me.FX.Delay.Enabled = True
                Me.FX.StreamRestartFX()
            Else
                Me.FX.Delay.Enabled = False
                Me.FX.StreamRestartFX()
            End If
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        Dim cb As CheckBox

        cb = sender

        If Me.mPlayer IsNot Nothing AndAlso Me.mPlayer.BassMixHandle <> 0 Then
            If cb.Checked Then
                Me.FX.BassReduction.Enabled = True
                Me.FX.StreamRestartFX()
            Else
                Me.FX.BassReduction.Enabled = False
                Me.FX.StreamRestartFX()
            End If
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        Dim cb As CheckBox

        cb = sender

        If Me.mPlayer IsNot Nothing AndAlso Me.mPlayer.BassMixHandle <> 0 Then
            If cb.Checked Then
                Me.FX.VoiceReduction.Enabled = True
                Me.FX.StreamRestartFX()
            Else
                Me.FX.VoiceReduction.Enabled = False
                Me.FX.StreamRestartFX()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking this box also sets the EQ preset name before the restart. Unchecking leaves that
    ''' name as it is.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Dim cb As CheckBox

        cb = sender

        If Me.mPlayer IsNot Nothing AndAlso Me.mPlayer.BassMixHandle <> 0 Then
            If cb.Checked Then
                Me.FX.EQ.Enabled = True
                Me.FX.EQ.sPresetName = "bright.xml"
                Me.FX.StreamRestartFX()
            Else
                Me.FX.EQ.Enabled = False
                Me.FX.StreamRestartFX()
            End If
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' This uses the same path that Button10 loads from.
        Project.SaveToXML("d:\temp\project.xml")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        LoadProject("d:\temp\project.xml")
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim tArr As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim ts As String

        ' The search covers all subfolders and matches either pattern. The collection returns full
        ' paths.
        tArr = My.Computer.FileSystem.GetFiles("d:\music", FileIO.SearchOption.SearchAllSubDirectories, "*.wma", "*.mp3")

        For Each ts In tArr
            Me.ListBox1.Items.Add(ts)
        Next
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' The list is cleared first, so the scan does not add entries to the previous contents.
        AudioLibrary.AudioFilesList.Clear()
        frmAudioLibraryOBJ.ScanNewFiles()
    End Sub

   
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim tCol As New Collection

        ' The second argument of Collection.Add is the key. Adding a key that already exists
        ' raises an ArgumentException.
        tCol.Add("1", "asd")
        tCol.Add("2", "asd2")

    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim vListObj As New VoiceFilesListClass
        Dim vPushPlayer As New VoiceFilePUSHPlayer
        Dim mixerHandle As Integer = BassMix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASSFlag.BASS_DEFAULT)
        Dim I As Integer
        Dim tSample As Double

        vListObj.AddRecording("D:\Temp\ClassTest\base.mp3", 0, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\4.mp3", 5, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\base2.mp3", 11, -1)
        vListObj.AddRecording("D:\Temp\ClassTest\2.mp3", 10, -1)

        ' OutStream is added to the mixer and the mixer starts before Init is called, so the push
        ' player's output stream has to exist from construction.
        BassMix.BASS_Mixer_StreamAddChannel(mixerHandle, vPushPlayer.OutStream, 0)
        BASS_ChannelPlay(mixerHandle, 0)
        vPushPlayer.Init(vListObj, 100000)
        vPushPlayer.Seek(0)
        I = 0
        ' Push is called about every 0.1 s until it returns False. DoEvents keeps the form
        ' responding during the busy wait.
        Do While vPushPlayer.Push = True
            tSample = DateAndTime.Timer
            ' DateAndTime.Timer counts seconds since midnight and drops back to 0 at midnight. The
            ' >= test ends the wait in that case: with tSample at 86399.95, a reading of 0.02 is
            ' below tSample.
            Do While DateAndTime.Timer - tSample < 0.1 AndAlso DateAndTime.Timer >= tSample
                Application.DoEvents()
            Loop
            I = I + 1
        Loop

        vPushPlayer.Stop()
        ' The mixer stream is freed only after the push player has stopped feeding it.
        BASS_StreamFree(mixerHandle)
    End Sub
End Class
