' Holds the audio device choices and the library and player window positions, reads and writes
' them as an XML settings file, and starts and stops BASS audio. Init loads the settings first,
' when asked, so InitBASSAudio can match the saved output device name to a BASS device number.
' Free saves the settings, when asked, and then frees every initialized output device. The
' FreeCalled flag links the two: InitBASSAudio clears it and Free sets it, so a second Free only
' saves. The window fields keep Integer.MinValue until a saved value is read.
Imports System.Runtime.InteropServices

Public Class AudioSettingsClass
    Public DeviceName As String = "" 'Audio device that is being used to output the sound (eg. DSOUND)
    Public DeviceFreq As Integer = 44100 'Audio Freqency

    Public RecDeviceName As String = ""
    ''' <summary>
    ''' Walks recording devices from index 0 until BASS reports no more, comparing names
    ''' case-insensitively. The loop does not stop at a match, so with duplicate names the last
    ''' index wins. For devices "Mic" and "Line In" and RecDeviceName "line in" it returns 1; with
    ''' no match it returns -1.
    ''' </summary>
    Public Function RecDeviceN() As Integer
        'Get Rec Device number from RecDeviceName
        Dim ResultDeviceN As Integer = -1
        Dim i As Integer
        Dim info As BASS_DEVICEINFO
        i = 0
        Do While BASS_RecordGetDeviceInfo(i, info) <> 0
            Dim RecDeviceName1 As String = Marshal.PtrToStringAnsi(info.name)

            If LCase(RecDeviceName1) = LCase(RecDeviceName) Then ResultDeviceN = i
            i += 1
        Loop
        Return ResultDeviceN

    End Function

    ''' <summary>
    ''' Same search over output devices, but it starts at 1 because BASS output device 0 is the
    ''' no-sound device. It also returns -1 when nothing matches.
    ''' </summary>
    Public Function DeviceN() As Integer
        'get output device number from Output DeviceName
        Dim ResultDeviceN As Integer = -1
        Dim i As Integer
        Dim info As BASS_DEVICEINFO
        i = 1
        Do While BASS_GetDeviceInfo(i, info) <> 0
            Dim DeviceName1 As String = Marshal.PtrToStringAnsi(info.name)

            If LCase(DeviceName1) = LCase(DeviceName) Then ResultDeviceN = i
            i += 1
        Loop
        Return ResultDeviceN

    End Function
End Class
Public Class AudioLibraryFormSettings_Class
    'frmAudioLibrary's Form Settings
    Public Left As Integer = Integer.MinValue
    Public Top As Integer = Integer.MinValue
    Public Width As Integer = Integer.MinValue
    Public Height As Integer = Integer.MinValue
    Public Visible As Boolean = True
End Class
Public Class PlayerFormSettings_Class
    'frmPlayer's Form Settings
    Public Left As Integer = Integer.MinValue
    Public Top As Integer = Integer.MinValue
End Class

'Application's Settings
Public Class ApplicationClass
    ''' <summary>
    ''' Resolved once, when the object is created, so later changes to My.Settings.IniPath are not
    ''' seen by this instance.
    ''' </summary>
    Private iniPath As String = Util.UTIL_GetAbsolutePath(My.Settings.IniPath)

    ''' <summary>
    ''' Shared by save and load; its wList is pointed at the library ListView right before each use.
    ''' </summary>
    Private LibraryListView_Settings As New util_ListViewColumn_ReaderWriter

    Public Username As String
    Public Key As String
    Public AudioSettings As New AudioSettingsClass

    Public AudioLibraryFormSettings As New AudioLibraryFormSettings_Class
    Public PlayerFormSettings As New PlayerFormSettings_Class



    Public LibraryScanFolders As String
    Public LastErrMessage As String
    Public ClearLibraryItems As Boolean = False
    Public FirstTimeRun As Boolean = True


    ' Needed to make sure that the audio devices are not freed twice
    Dim FreeCalled As Boolean = True

    'Settings are saved as an .XML file
    Public Function SaveSettings() As Boolean
        ' Returns False only when the file cannot be opened for writing; errors after that are not
        ' caught here.
        Dim w As Xml.XmlTextWriter
        Try
            w = New Xml.XmlTextWriter(iniPath, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try

        w.Formatting = Xml.Formatting.Indented
        w.Indentation = 4 'width of the indent (number of indent characters)
        w.WriteStartDocument() 'XML data start

        w.WriteStartElement("Settings")

        w.WriteElementString("Audio.InputDevice", AudioSettings.RecDeviceName)
        w.WriteElementString("Audio.OutputDevice", AudioSettings.DeviceName)
        w.WriteElementString("LibraryScanFolders", AudioLibrary.GetScanDirsString())

        w.WriteElementString("LibraryScanFolders", AudioLibrary.GetScanDirsString())


        w.WriteElementString("Library.Visible", CStr(frmAudioLibraryOBJ.Visible))
        w.WriteElementString("Library.Left", CStr(frmAudioLibraryOBJ.curLeft))
        w.WriteElementString("Library.Top", CStr(frmAudioLibraryOBJ.curTop))
        w.WriteElementString("Library.Width", CStr(frmAudioLibraryOBJ.curWidth))
        w.WriteElementString("Library.Height", CStr(frmAudioLibraryOBJ.curHeight))

        w.WriteElementString("Player.Left", CStr(frmPlayerOBJ.Left))
        w.WriteElementString("Player.Top", CStr(frmPlayerOBJ.Top))

        ' Always written as False, so any later load of this file reads FirstTimeRun as False.
        w.WriteElementString("FirstTimeRun", CStr(False))


        w.WriteStartElement("LibraryColumns")
        ' The column writer adds its own nodes inside the LibraryColumns element opened just
        ' above.
        LibraryListView_Settings.wList = frmAudioLibraryOBJ.ListView1
        LibraryListView_Settings.SaveToFile(w)
        w.WriteEndElement()

        w.WriteEndDocument() 'XML data end
        w.Close()
        Return True
    End Function

    'Load an XML Settings file
    Public Function LoadSettings() As Boolean
        ' A missing file leaves every field at its current value.
        If My.Computer.FileSystem.FileExists(iniPath) = False Then Return False

        'Open an XML Document for Reading
        Dim reader As Xml.XmlTextReader
        Try
            reader = New Xml.XmlTextReader(iniPath)
            ' With no resolver, external resources the file refers to are not fetched while
            ' parsing.
            reader.XmlResolver = Nothing

            'Go to xml tag "<settings>"
            While ((reader.IsStartElement("Settings") = False) And (reader.EOF = False))
                ' Keeps the UI responsive while nodes before the Settings element are skipped.
                Application.DoEvents()
                reader.Read() 'Read the next xml node
            End While

            ' Tags are matched case-insensitively and unknown elements are skipped. A repeated tag
            ' keeps the last value read. A malformed file stops the reading with a message; the
            ' values read up to there stay.
            While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case LCase(reader.Name)
                        Case LCase("LibraryScanFolders") : LibraryScanFolders = reader.ReadString()
                        Case LCase("LibraryColumns")
                            LibraryListView_Settings.wList = frmAudioLibraryOBJ.ListView1
                            LibraryListView_Settings.LoadFromFile(reader, "LibraryColumns")
                        Case LCase("Audio.InputDevice") : AudioSettings.RecDeviceName = reader.ReadString()
                        Case LCase("Audio.OutputDevice") : AudioSettings.DeviceName = reader.ReadString()
                        Case LCase("FirstTimeRun") : FirstTimeRun = Util.ReadBoolean(reader)

                            'Form Settings
                        Case LCase("Library.Left") : App.AudioLibraryFormSettings.Left = CInt(Util.ReadFloat(reader))
                        ' CInt rounds halves to the nearest even integer, so a stored 12.5 becomes
                        ' 12 and 13.5 becomes 14.
                        Case LCase("Library.Top") : App.AudioLibraryFormSettings.Top = CInt(Util.ReadFloat(reader))
                        Case LCase("Library.Width") : App.AudioLibraryFormSettings.Width = CInt(Util.ReadFloat(reader))
                        Case LCase("Library.Height") : App.AudioLibraryFormSettings.Height = CInt(Util.ReadFloat(reader))
                        Case LCase("Library.Visible") : App.AudioLibraryFormSettings.Visible = Util.ReadBoolean(reader)

                        Case LCase("Player.Left") : App.PlayerFormSettings.Left = CInt(Util.ReadFloat(reader))
                        Case LCase("Player.Top") : App.PlayerFormSettings.Top = CInt(Util.ReadFloat(reader))


                    End Select
                End If
            End While
        Catch ex As Exception
            ' The reader can still be Nothing here if its constructor threw.
            If reader IsNot Nothing Then reader.Close()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "LoadSettings error")
            Return False
        End Try
        reader.Close()

        Return True
    End Function

    Public Function Init(Optional ByVal CallLoadSettings As Boolean = True) As Boolean
        ' The result of LoadSettings is ignored, so a missing or bad file still lets audio start
        ' with default values.
        If CallLoadSettings = True Then LoadSettings()

        If InitBASSAudio() = False Then
            Return False
        End If

        Return True
    End Function


    Private Function InitBASSAudio() As Boolean
        'check the correct BASS was loaded
        If (HiWord(BASS_GetVersion()) <> BASSVERSION) Then
            ' Only the high word of the DLL version is compared with BASSVERSION. On a mismatch
            ' End stops the whole application, so the caller never gets a return value.
            MsgBox("An incorrect version of BASS.DLL was loaded" & vbCrLf & _
                "Version loaded: " & Hex(BASS_GetVersion()), MsgBoxStyle.Critical)
            End
        End If

        'Get the output device number from the Device's Name
        Dim OutputDeviceNum As Integer = -1
        ' Output devices are scanned from 1, as in DeviceN. The last case-insensitive name match
        ' wins. If nothing matches, -1 is passed to BASS_Init, which BASS treats as the default
        ' device.
        Dim i As Integer
        Dim info As New BASS_DEVICEINFO
        i = 1
        Do While BASS_GetDeviceInfo(i, info) <> 0
            Dim DeviceName As String = Marshal.PtrToStringAnsi(info.name)
            If LCase(DeviceName) = LCase(AudioSettings.DeviceName) Then OutputDeviceNum = i
            i += 1
        Loop
        BASS_Init(OutputDeviceNum, AudioSettings.DeviceFreq, BASS_DEVICE_LATENCY, 0, 0)

        Dim info2 As New BASS_INFO
        BASS_GetInfo(info2)

        'set the update period
        BASS_SetConfig(BASS_CONFIG_UPDATEPERIOD, 500)

        ' From here on Free will release devices. The function reaches this point and returns True
        ' whenever the version check passed.
        FreeCalled = False
        Return True
    End Function

    ''' <summary>
    ''' Saving happens before the FreeCalled check, so it also runs when audio was never started or
    ''' was already freed.
    ''' </summary>
    Public Sub Free(Optional ByVal CallSaveSettings As Boolean = True)
        If CallSaveSettings = True Then SaveSettings()
        If FreeCalled = True Then Exit Sub

        'Free BASSAudio
        Dim i As Integer
        Dim info As New BASS_DEVICEINFO
        i = 1
        ' Checks each output device and frees only those flagged BASS_DEVICE_INIT. BASS_SetDevice
        ' comes first because BASS_Free acts on the currently selected device.
        Do While BASS_GetDeviceInfo(i, info) <> 0
            If (info.flags And BASS_DEVICE_INIT) <> 0 Then
                BASS_SetDevice(i)
                BASS_Free()
            End If
            i += 1
        Loop

        FreeCalled = True
    End Sub

End Class
