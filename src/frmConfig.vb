' Lets the user edit the library's scan folder list and choose BASS output and recording devices.
' It can also play a test sound on an output device and show a live input level meter. Load fills
' the three lists from AudioLibrary and BASS. OK writes the changes back, and Cancel restarts
' output on the stored device. Both end in Close, whose handler stops any recording test and frees
' the test stream. Output list positions are device numbers minus one, while recording list
' positions equal device numbers.
Imports System.Runtime.InteropServices
Public Class frmConfig


    ''' <summary>
    ''' BASS handle of the test sound stream, created on the first output test and reused by later
    ''' tests; 0 means not created yet.
    ''' </summary>
    Private OutputTestStream As Integer = 0


    Private Sub frmConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs for OK, Cancel and the window's own close box, so test resources are released
        ' on every exit path.
        Util_StopRecTest()
        If OutputTestStream Then
            BASS_StreamFree(OutputTestStream)
        End If
    End Sub

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetScanDirs(AudioLibrary.GetScanDirsString())

        Dim i As Integer = 1
        Dim wDevInfo As BASS_DEVICEINFO
        Dim deviceName As String

        ' Output enumeration starts at device 1, so list item k is BASS device k+1; OK and the
        ' output test add 1 back.
        Do While BASS_GetDeviceInfo(i, wDevInfo)

            deviceName = Marshal.PtrToStringAnsi(wDevInfo.name)
            ListBox3.Items.Add(deviceName)
            i = i + 1
        Loop

        ' Assigning a saved name that is not in the list must not stop loading; the check below
        ' then falls back to the current device.
        On Error Resume Next
        ListBox3.SelectedItem = App.AudioSettings.DeviceName
        On Error GoTo 0

        If ListBox3.SelectedIndex = -1 Then
            'If a config not configured use the current default device
            Dim MyDev As Integer = BASS_GetDevice()
            ' Converts the current device number to its list position, e.g. device 2 becomes item
            ' 1, while -1 leaves nothing selected.
            ListBox3.SelectedIndex = IIf(MyDev = -1, -1, MyDev - 1)
        End If

        'Now the REC devices
        i = 0
        ' Recording devices start at 0, so list positions match device numbers with no offset.
        Do While BASS_RecordGetDeviceInfo(i, wDevInfo)
            deviceName = Marshal.PtrToStringAnsi(wDevInfo.name)
            ListBox2.Items.Add(deviceName)
            i = i + 1
        Loop

        On Error Resume Next
        ListBox2.SelectedItem = App.AudioSettings.RecDeviceName
        On Error GoTo 0

        If ListBox2.SelectedIndex = -1 Then
            ' The default recording device (-1) is opened briefly just to learn its number, then
            ' freed at once.
            If BASS_RecordInit(-1) = 1 Then
                Dim MyDev As Integer = BASS_RecordGetDevice()
                BASS_RecordFree()
                ListBox2.SelectedIndex = MyDev
            End If
        End If

    End Sub

#Region "Folders Scan"

    ''' <summary>
    ''' An empty string returns before Clear, so the current list stays as it is; empty pieces such
    ''' as the one before a leading "|" are skipped.
    ''' </summary>
    Private Sub SetScanDirs(ByVal wPaths As String)
        'Paths separated with |

        If wPaths = "" Then Exit Sub
        ListBox1.Items.Clear()
        Dim myPaths() As String
        Dim myPath As String
        myPaths = Split(wPaths, "|")
        For Each myPath In myPaths
            If myPath = "" Then Continue For
            ListBox1.Items.Add(myPath)
        Next
    End Sub

    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        ' With no selection SelectedItem is Nothing, which VB compares equal to "", so nothing is
        ' removed.
        If ListBox1.SelectedItem = "" Then Exit Sub
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
    End Sub

    Private Sub btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Add.Click
        ' Clearing the path first makes a cancelled dialog show up as "" below.
        FolderBrowserDialog1.SelectedPath = ""
        FolderBrowserDialog1.ShowDialog(Me)
        If FolderBrowserDialog1.SelectedPath = "" Then Exit Sub
        Dim s As String
        For Each s In ListBox1.Items
            ' Case-insensitive prefix test on whole folder names: a folder equal to or inside a
            ' listed one is refused, e.g. with "C:\Music" listed, "c:\music\Rock" is rejected and
            ' "C:\Music2" is not. A parent of a listed folder is still accepted.
            If (LCase(FolderBrowserDialog1.SelectedPath).Replace("\", "/").TrimEnd("/"c) & "/").StartsWith(LCase(s).Replace("\", "/").TrimEnd("/"c) & "/") Then
                MsgBox("Folder already in list:" & vbNewLine & s)
                Exit Sub
            End If
        Next

        ListBox1.Items.Add(FolderBrowserDialog1.SelectedPath)
    End Sub

#End Region

#Region "Config save"

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim MyPaths As String = ""
        For Each s As String In ListBox1.Items
            ' Each path gets a leading separator, e.g. two folders give "|C:\A|D:\B"; SetScanDirs
            ' skips the empty first piece.
            MyPaths = MyPaths & "|" & s
        Next

        'In MyPaths we have all scan paths, if the are the same do nothing, if not asign new path
        If LCase(MyPaths) <> LCase(AudioLibrary.GetScanDirsString) Then
            MsgBox("The new folder(s) will be scanned when the application starts")

            AudioLibrary.SetScanDirs(MyPaths)
        End If

        If CheckBox1.Checked Then
            App.ClearLibraryItems = True
            MsgBox("Library items will be re scanned when the application starts")
        End If

        If ListBox3.SelectedIndex <> -1 Then
            Dim MyDev As Integer
            Dim wDevInfo As BASS_DEVICEINFO

            ' List position back to BASS device number; see the enumeration in Load.
            MyDev = ListBox3.SelectedIndex + 1

            'Is it sound available ?
            If BASS_GetDeviceInfo(MyDev, wDevInfo) Then

                'INIT AUDIO PLAYER?
                If (wDevInfo.flags And BASS_DEVICE_INIT) = 0 Then
                    ' Initializes the device only when BASS reports it as not yet initialized.
                    BASS_Init(MyDev, App.AudioSettings.DeviceFreq, BASS_DEVICE_LATENCY, 0, 0)
                End If
            End If

            If BASS_SetDevice(MyDev) = 0 Then
                MsgBox("Error setting new output device", MsgBoxStyle.Exclamation)
            End If

            BASS_Start()

            App.AudioSettings.DeviceName = ListBox3.SelectedItem

            ' The mixer takes the list position, not the BASS device number.
            frmPlayer.PbMicX1.MixerSelect = MyDev - 1

            ProjectModule.Project.UpdateOutStream_Device()
        End If

        ' Saved even with no selection, in which case Nothing is stored.
        App.AudioSettings.RecDeviceName = ListBox2.SelectedItem


        Me.Close()
    End Sub

    Private Sub BtnTestOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestOutput.Click
        If ListBox3.SelectedIndex <> -1 Then

            Dim MyDev As Integer
            Dim wDevInfo As BASS_DEVICEINFO
            MyDev = ListBox3.SelectedIndex + 1

            If OutputTestStream = 0 Then
                ' The stream is created once and moved between devices below; a stream that
                ' already exists is stopped so it can restart.
                OutputTestStream = BASS_StreamCreateFileEX(0, My.Settings.SoundTestAudioFile, 0, 0, 0)
            Else
                BASS_ChannelStop(OutputTestStream)
            End If

            If BASS_GetDeviceInfo(MyDev, wDevInfo) Then
                If (wDevInfo.flags And BASS_DEVICE_INIT) = 0 Then
                    'INIT AUDIO PLAYER?
                    If BASS_Init(MyDev, App.AudioSettings.DeviceFreq, BASS_DEVICE_LATENCY, 0, 0) = 0 Then
                        MsgBox("Error initializing device", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If
            End If

            ' Moves the test stream to the chosen device, which must already be initialized, hence
            ' the step above.
            BASS_ChannelSetDevice(OutputTestStream, MyDev)

            If BASS_SetDevice(MyDev) Then
                BASS_Start()

                ' -1 restarts playback from the beginning on every click.
                BASS_ChannelPlay(OutputTestStream, -1)
            Else
                'Not audio device available
                BASS_Start()

            End If
        End If
    End Sub


#End Region

#Region "Rec test"

    ''' <summary>
    ''' Recording channel of the input test; nonzero also means the meter timer is running.
    ''' </summary>
    Private recHandle As Integer = 0
    ''' <summary>
    ''' Meter level from 0 to 40 written by the timer and drawn by the paint handler.
    ''' </summary>
    Private recCurLevel As Double

    ''' <summary>
    ''' Bytes that must be buffered before the timer measures, so each reading covers a block of
    ''' input.
    ''' </summary>
    Const recTestBufferSize As Integer = 10000

    Private Sub BtnTestInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestInput.Click
        Dim myDev As Integer
        ' List position is the recording device number; -1 (nothing selected) asks BASS for the
        ' default device.
        myDev = ListBox2.SelectedIndex
        Util_StopRecTest()
        If BASS_RecordInit(myDev) Then
            ' Stereo 16-bit recording with no callback, so samples stay buffered until the timer
            ' reads them.
            recHandle = BASS_RecordStart(App.AudioSettings.DeviceFreq, 2, 0, 0, 0)
            If recHandle Then
                RecTestTimer.Enabled = True
            Else
                BASS_RecordFree()
                MsgBox("Error starting the recording process")
            End If
        Else
            MsgBox("Error opening the device")
        End If

    End Sub

    ''' <summary>
    ''' Stops the channel, frees the recording device and disables the timer, leaving the form ready
    ''' for a new test or closing.
    ''' </summary>
    Private Sub Util_StopRecTest()
        If recHandle Then
            BASS_ChannelStop(recHandle)
            BASS_RecordFree()
            recHandle = 0
            RecTestTimer.Enabled = False
        End If

    End Sub

    Private Sub RecTestTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecTestTimer.Tick
        If recHandle = 0 Then Exit Sub
        Dim recByteCount As Integer
        ' With a length of 0, BASS reports how many bytes are waiting in the recording buffer
        ' without removing any.
        recByteCount = BASS_ChannelGetData(recHandle, 0, 0)
        If recByteCount <= recTestBufferSize Then Exit Sub

        Dim pwfx As IntPtr
        pwfx = Marshal.AllocHGlobal(recByteCount + 10)
        Dim recDataArr16() As Short, recByteSampleCount As Integer
        ' Two bytes per 16-bit sample, e.g. 12000 bytes give 6000 samples.
        recByteSampleCount = CInt(recByteCount / 2)
        ReDim recDataArr16(recByteSampleCount)
        BASS_ChannelGetData(recHandle, pwfx, recByteCount)
        Marshal.Copy(pwfx, recDataArr16, 0, recByteSampleCount)
        Marshal.FreeHGlobal(pwfx)

        Dim marker As Integer = 0
        Dim totalMarkers As Integer
        Dim accumPeak As Long = 0
        Dim accumPeakR As Long = 0
        Dim samplesInMarker As Integer = 100
        totalMarkers = 0

        ' Samples are split into blocks of 100 interleaved values, 50 left (even) and 50 right
        ' (odd); each block's peak per side is squared and summed, e.g. 6000 samples give 60
        ' blocks.
        Do While marker < recByteSampleCount

            Dim start As Integer = marker

            Dim markerPeak As Integer = 0
            Dim markerPeakR As Integer = 0

            Do While (marker - start) < samplesInMarker And marker < recByteSampleCount

                If Math.Abs(CInt(recDataArr16(marker))) > markerPeak Then markerPeak = Math.Abs(CInt(recDataArr16(marker)))
                marker += 1
                If Math.Abs(CInt(recDataArr16(marker))) > markerPeakR Then markerPeakR = Math.Abs(CInt(recDataArr16(marker)))
                marker += 1
            Loop

            accumPeak = accumPeak + (markerPeak * markerPeak)
            accumPeakR = accumPeakR + (markerPeakR * markerPeakR)

            totalMarkers += 1

        Loop

        Dim Rms, Rmsr As Double
        Dim Db As Double
        ' Root mean square of the block peaks; totalMarkers is at least 1 because over 10000 bytes
        ' are needed to get here.
        Rms = Math.Sqrt(accumPeak / totalMarkers)
        Rmsr = Math.Sqrt(accumPeakR / totalMarkers)

        Db = Get_dB_From_int16RMS(Rms, Rmsr)

        ' Shifts the decibel value by 40, e.g. a Db of -30 gives 10, a quarter of the bar; the
        ' result is passed to UTIL_FixValue with bounds 0 and 40.
        recCurLevel = UTIL_FixValue(100 + Db - 60, 0, 40)

        PictureBox1.Refresh()
    End Sub


    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If recCurLevel = 0 Then Exit Sub
        ' The bar's width is proportional to level/40, so a level of 40 fills the whole box.
        e.Graphics.FillRectangle(Brushes.Green, 0, 0, CInt(PictureBox1.Width * (recCurLevel / 40)), PictureBox1.Height)

    End Sub

#End Region

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        ' Discards device changes made by tests and returns output to the device stored in the
        ' settings.
        BASS_Stop()
        BASS_SetDevice(App.AudioSettings.DeviceN())
        BASS_Start()
        Me.Close()
    End Sub


End Class
