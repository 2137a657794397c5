' Stand-in for the BASS audio library (bass.dll, bassmix.dll, basswma.dll and tags.dll), which
' cannot be had here. Only the members the program calls. All audio is 44100 Hz, 2 channels,
' 16-bit. Files are decoded with ffmpeg, WMA is encoded with ffmpeg and tags are read with ffprobe.
' The devices are stand-ins (no sound card): output device 1 discards what plays, or appends it as
' raw PCM to the file named by BASS_STUB_OUTPUT; recording device 0 gives silence, or the decoded
' file named by BASS_STUB_INPUT.
Imports System.Collections.Concurrent
Imports System.Runtime.InteropServices

Public Delegate Sub DSPPROC(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)

Public Enum BASSFlag
    BASS_DEFAULT = 0
End Enum

Public Structure BASS_DEVICEINFO
    Public name As IntPtr
    Public driver As IntPtr
    Public flags As Integer
End Structure

Public Structure BASS_INFO
    Public latency As Integer
End Structure

Public Structure BASS_DX8_ECHO
    Public fWetDryMix As Single
    Public fFeedback As Single
    Public fLeftDelay As Single
    Public fRightDelay As Single
    Public lPanDelay As Integer
End Structure

Public Structure BASS_DX8_REVERB
    Public fInGain As Single
    Public fReverbMix As Single
    Public fReverbTime As Single
    Public fHighFreqRTRatio As Single
End Structure

Public Structure BASS_DX8_PARAMEQ
    Public fCenter As Single
    Public fBandwidth As Single
    Public fGain As Single
End Structure

''' <summary>One effect (DX8 echo, reverb or parametric EQ) set on a channel.</summary>
Friend Class BassFX
    Public Handle, Type, Priority As Integer
    Public Params As Object
    Private Lines(1)() As Single
    Private LinePos As Integer
    Private Combs(7)() As Single
    Private CombPos(7) As Integer
    Private X1(1), X2(1), Y1(1), Y2(1) As Double

    Public Sub Process(ByVal s() As Single)
        Select Case Type
            Case BASSMain.BASS_FX_DX8_ECHO : Echo(CType(Params, BASS_DX8_ECHO), s)
            Case BASSMain.BASS_FX_DX8_REVERB : Reverb(CType(Params, BASS_DX8_REVERB), s)
            Case BASSMain.BASS_FX_DX8_PARAMEQ : PeakEQ(CType(Params, BASS_DX8_PARAMEQ), s)
        End Select
    End Sub

    ''' <summary>
    ''' The echo is computed in software and lPanDelay is ignored, whereas the DX8 echo swaps the
    ''' delays between sides when it is set.
    ''' </summary>
    Private Sub Echo(ByVal p As BASS_DX8_ECHO, ByVal s() As Single)
        If Lines(0) Is Nothing Then Lines(0) = New Single(88200) {} : Lines(1) = New Single(88200) {}
        Dim n As Integer = Lines(0).Length
        Dim delay() As Integer = {CInt(p.fLeftDelay * 44.1), CInt(p.fRightDelay * 44.1)}
        Dim wet As Single = p.fWetDryMix / 100, fb As Single = p.fFeedback / 100
        For i As Integer = 0 To s.Length - 2 Step 2
            For c As Integer = 0 To 1
                Dim d As Single = Lines(c)((LinePos - Math.Max(1, Math.Min(delay(c), n - 1)) + n) Mod n)
                Lines(c)(LinePos) = s(i + c) + d * fb
                s(i + c) = s(i + c) * (1 - wet) + d * wet
            Next
            LinePos = (LinePos + 1) Mod n
        Next
    End Sub

    ''' <summary>
    ''' fHighFreqRTRatio is not used, so high frequencies decay as fast as low ones, unlike the DX8
    ''' reverb.
    ''' </summary>
    Private Sub Reverb(ByVal p As BASS_DX8_REVERB, ByVal s() As Single)
        ' Four parallel comb filters per side, each decaying by 60 dB over fReverbTime.
        Dim lengths() As Integer = {1310, 1636, 1813, 1927}
        Dim mix As Double = 10 ^ (p.fReverbMix / 20) * 10 ^ (p.fInGain / 20)
        For i As Integer = 0 To s.Length - 2 Step 2
            For c As Integer = 0 To 1
                Dim wetSum As Double = 0
                For k As Integer = 0 To 3
                    Dim j As Integer = c * 4 + k
                    If Combs(j) Is Nothing Then Combs(j) = New Single(lengths(k) + c * 23 - 1) {}
                    Dim line() As Single = Combs(j)
                    Dim g As Double = 10 ^ (-3 * (line.Length / 44.1) / Math.Max(p.fReverbTime, 1))
                    Dim y As Single = line(CombPos(j))
                    line(CombPos(j)) = CSng(s(i + c) + y * g)
                    CombPos(j) = (CombPos(j) + 1) Mod line.Length
                    wetSum += y
                Next
                s(i + c) = CSng(s(i + c) + wetSum / 4 * mix)
            Next
        Next
    End Sub

    Private Sub PeakEQ(ByVal p As BASS_DX8_PARAMEQ, ByVal s() As Single)
        Dim a As Double = 10 ^ (p.fGain / 40), w0 As Double = 2 * Math.PI * p.fCenter / 44100
        Dim alpha As Double = Math.Sin(w0) * Math.Sinh(Math.Log(2) / 2 * (p.fBandwidth / 12) * w0 / Math.Sin(w0))
        Dim a0 As Double = 1 + alpha / a
        Dim b0 As Double = (1 + alpha * a) / a0, b1 As Double = -2 * Math.Cos(w0) / a0, b2 As Double = (1 - alpha * a) / a0
        Dim a1 As Double = b1, a2 As Double = (1 - alpha / a) / a0
        For i As Integer = 0 To s.Length - 2 Step 2
            For c As Integer = 0 To 1
                Dim y As Double = b0 * s(i + c) + b1 * X1(c) + b2 * X2(c) - a1 * Y1(c) - a2 * Y2(c)
                X2(c) = X1(c) : X1(c) = s(i + c) : Y2(c) = Y1(c) : Y1(c) = y
                s(i + c) = CSng(y)
            Next
        Next
    End Sub
End Class

Friend Class BassDSP
    Public Handle, User, Priority As Integer
    Public Proc As DSPPROC
End Class

''' <summary>A file, push, recording or mixer channel.</summary>
Friend Class BassChannel
    Public Handle As Integer
    Public Data() As Byte
    Public FilePath As String
    Public Pos As Integer
    Public Queue As List(Of Byte)
    Public IsMixer, IsDecode, Playing, Paused, Recording As Boolean
    Public InputPos As Integer
    Public Sources As New List(Of BassChannel)
    Public Mixer As BassChannel
    Public Volume As Single = 1
    Public Device As Integer
    Public Effects As New List(Of Object)
    Public Tags As Dictionary(Of String, String)

    Public Function Available() As Integer
        If Queue IsNot Nothing Then SyncLock Queue : Return Queue.Count : End SyncLock
        If Data IsNot Nothing Then Return Data.Length - Pos
        Return 0
    End Function

    ''' <summary>Up to n bytes of the channel's own data, through its DSPs and effects.</summary>
    Public Function Read(ByVal n As Integer) As Byte()
        Dim b() As Byte
        If Queue IsNot Nothing Then
            SyncLock Queue
                b = Queue.GetRange(0, Math.Min(n, Queue.Count)).ToArray()
                Queue.RemoveRange(0, b.Length)
            End SyncLock
        ElseIf Data IsNot Nothing Then
            b = New Byte(Math.Max(0, Math.Min(n, Data.Length - Pos)) - 1) {}
            Array.Copy(Data, Pos, b, 0, b.Length)
        Else
            Dim sum(n \ 2 - 1) As Integer
            For Each src As BassChannel In Sources.ToArray()
                If Not src.Paused Then BASSMain.AddScaled(sum, src.Read(n), src.Volume)
            Next
            b = BASSMain.Clip(sum)
        End If
        Pos += b.Length
        For Each fx As Object In Effects.ToArray()
            If TypeOf fx Is BassDSP Then
                Dim d As BassDSP = CType(fx, BassDSP)
                Dim p As IntPtr = Marshal.AllocHGlobal(b.Length + 4)
                Marshal.Copy(b, 0, p, b.Length)
                d.Proc(d.Handle, Handle, p, b.Length, d.User)
                Marshal.Copy(p, b, 0, b.Length)
                Marshal.FreeHGlobal(p)
            Else
                Dim s(b.Length \ 2 - 1) As Single
                For i As Integer = 0 To s.Length - 1 : s(i) = BitConverter.ToInt16(b, i * 2) : Next
                CType(fx, BassFX).Process(s)
                Dim sum(s.Length - 1) As Integer
                For i As Integer = 0 To s.Length - 1 : sum(i) = CInt(Math.Max(-40000.0F, Math.Min(40000.0F, s(i)))) : Next
                b = BASSMain.Clip(sum)
            End If
        Next
        Return b
    End Function
End Class

Public Module BASSMain
    Public Const BASSVERSION As Integer = &H204
    Public Const BASS_STREAM_DECODE As Integer = &H200000
    Public Const BASS_MP3_SETPOS As Integer = &H20000
    Public Const BASS_ATTRIB_VOL As Integer = 2
    Public Const BASS_CONFIG_BUFFER As Integer = 0
    Public Const BASS_CONFIG_UPDATEPERIOD As Integer = 1
    Public Const BASS_DEVICE_ENABLED As Integer = 1
    Public Const BASS_DEVICE_DEFAULT As Integer = 2
    Public Const BASS_DEVICE_INIT As Integer = 4
    Public Const BASS_DEVICE_LATENCY As Integer = 256
    Public Const BASS_ERROR_MEM As Integer = 1
    Public Const BASS_ERROR_FILEOPEN As Integer = 2
    Public Const BASS_ERROR_DRIVER As Integer = 3
    Public Const BASS_ERROR_HANDLE As Integer = 5
    Public Const BASS_ERROR_FORMAT As Integer = 6
    Public Const BASS_ERROR_INIT As Integer = 8
    Public Const BASS_ERROR_ALREADY As Integer = 14
    Public Const BASS_ERROR_DEVICE As Integer = 23
    Public Const BASS_ERROR_NOTAVAIL As Integer = 37
    Public Const BASS_ERROR_DX As Integer = 39
    Public Const BASS_ERROR_UNKNOWN As Integer = -1
    Public Const BASS_FX_DX8_ECHO As Integer = 3
    Public Const BASS_FX_DX8_PARAMEQ As Integer = 7
    Public Const BASS_FX_DX8_REVERB As Integer = 8

    Friend ReadOnly Lock As New Object
    Friend ReadOnly Channels As New ConcurrentDictionary(Of Integer, BassChannel)
    Private NextHandle As Integer = &H10000
    <ThreadStatic()> Private LastError As Integer
    Private OutInit(1) As Boolean
    Private CurDevice As Integer = -1
    Private RecInit As Boolean
    Private Started As Boolean = True
    Private Config As New Dictionary(Of Integer, Integer) From {{BASS_CONFIG_BUFFER, 500}, {BASS_CONFIG_UPDATEPERIOD, 100}}
    Private ReadOnly DeviceNames() As IntPtr = {Marshal.StringToHGlobalAnsi("No sound"), Marshal.StringToHGlobalAnsi("Stand-in output (no sound card)"), Marshal.StringToHGlobalAnsi("Stand-in input (no sound card)")}
    Private DeviceThread As Threading.Thread
    Private InputData() As Byte
    Private InputName As String
    Private OutputFile As IO.FileStream

    Public Function HiWord(ByVal dw As Integer) As Integer
        Return (dw >> 16) And &HFFFF
    End Function

    Friend Function Fail(ByVal code As Integer, Optional ByVal result As Integer = 0) As Integer
        LastError = code
        Return result
    End Function

    Friend Function Find(ByVal handle As Integer) As BassChannel
        Dim c As BassChannel = Nothing
        If Channels.TryGetValue(handle, c) Then LastError = 0 Else LastError = BASS_ERROR_HANDLE
        Return c
    End Function

    Friend Function Add(ByVal c As BassChannel) As Integer
        c.Handle = Threading.Interlocked.Increment(NextHandle)
        c.Device = Math.Max(CurDevice, 1)
        Channels(c.Handle) = c
        If DeviceThread Is Nothing Then
            DeviceThread = New Threading.Thread(AddressOf DeviceLoop) With {.IsBackground = True}
            DeviceThread.Start()
        End If
        LastError = 0
        Return c.Handle
    End Function

    Friend Sub AddScaled(ByVal sum() As Integer, ByVal b() As Byte, ByVal volume As Single)
        For i As Integer = 0 To Math.Min(sum.Length, b.Length \ 2) - 1
            sum(i) += CInt(BitConverter.ToInt16(b, i * 2) * volume)
        Next
    End Sub

    Friend Function Clip(ByVal sum() As Integer) As Byte()
        Dim b(sum.Length * 2 - 1) As Byte
        For i As Integer = 0 To sum.Length - 1
            Dim v As Short = CShort(Math.Max(-32768, Math.Min(32767, sum(i))))
            b(i * 2) = CByte(v And &HFF) : b(i * 2 + 1) = CByte((v >> 8) And &HFF)
        Next
        Return b
    End Function

    ''' <summary>Decodes a whole file to 44100 Hz 16-bit stereo PCM with ffmpeg; Nothing when it fails.</summary>
    Friend Function Decode(ByVal file As String) As Byte()
        Dim p As Process = StartTool("ffmpeg", "-nostdin -v quiet -i """ & file & """ -f s16le -ac 2 -ar 44100 -", False)
        Dim ms As New IO.MemoryStream
        p.StandardOutput.BaseStream.CopyTo(ms)
        p.WaitForExit()
        If p.ExitCode <> 0 Then Return Nothing
        Return ms.ToArray()
    End Function

    Friend Function StartTool(ByVal tool As String, ByVal args As String, ByVal input As Boolean) As Process
        Dim si As New ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = Not input, .RedirectStandardInput = input}
        Return Process.Start(si)
    End Function

    Friend Function UnixPath(ByVal file As String) As String
        Return Replace(file, "\", "/")
    End Function

    Private Sub DeviceLoop()
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim done As Long = 0
        Do
            Threading.Thread.Sleep(10)
            Dim frames As Long = CLng(clock.Elapsed.TotalSeconds * 44100) - done
            If frames <= 0 Then Continue Do
            done += frames
            Dim n As Integer = CInt(frames) * 4
            SyncLock Lock
                Dim sum(n \ 2 - 1) As Integer
                Dim playing As Boolean = False
                For Each c As BassChannel In Channels.Values
                    If c.Recording Then
                        Dim b(n - 1) As Byte
                        If InputData IsNot Nothing AndAlso c.InputPos < InputData.Length Then
                            Array.Copy(InputData, c.InputPos, b, 0, Math.Min(n, InputData.Length - c.InputPos))
                        End If
                        c.InputPos += n
                        SyncLock c.Queue : c.Queue.AddRange(b) : End SyncLock
                    ElseIf c.Playing AndAlso Started AndAlso OutInit(c.Device) Then
                        AddScaled(sum, c.Read(n), c.Volume)
                        playing = True
                        ' A file that has played to its end stops.
                        If c.Data IsNot Nothing AndAlso c.Pos >= c.Data.Length Then c.Playing = False
                    End If
                Next
                Dim outName As String = Environment.GetEnvironmentVariable("BASS_STUB_OUTPUT")
                If playing AndAlso Not String.IsNullOrEmpty(outName) Then
                    If OutputFile Is Nothing Then OutputFile = New IO.FileStream(outName, IO.FileMode.Append)
                    OutputFile.Write(Clip(sum), 0, n)
                    OutputFile.Flush()
                End If
            End SyncLock
        Loop
    End Sub

#Region "Devices"
    Public Function BASS_GetVersion() As Integer
        ' The version is fixed, where BASS reports the version of the loaded bass.dll.
        Return &H2040000
    End Function

    Public Function BASS_ErrorGetCode() As Integer
        Return LastError
    End Function

    Public Function BASS_GetDeviceInfo(ByVal device As Integer, ByRef info As BASS_DEVICEINFO) As Integer
        If device < 0 Or device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        info.name = DeviceNames(device)
        info.driver = IntPtr.Zero
        info.flags = BASS_DEVICE_ENABLED Or If(device = 1, BASS_DEVICE_DEFAULT, 0) Or If(OutInit(device), BASS_DEVICE_INIT, 0)
        Return 1
    End Function

    ''' <summary>
    ''' freq, flags, win and clsid are ignored, so output always runs at 44100 Hz, whereas BASS uses
    ''' freq as the output sample rate.
    ''' </summary>
    Public Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As Integer, ByVal win As Integer, ByVal clsid As Integer) As Integer
        If device = -1 Then device = 1
        If device < 0 Or device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        SyncLock Lock
            If OutInit(device) Then Return Fail(BASS_ERROR_ALREADY)
            OutInit(device) = True
            CurDevice = device
        End SyncLock
        Return Fail(0, 1)
    End Function

    Public Function BASS_Free() As Integer
        SyncLock Lock
            If CurDevice < 0 OrElse Not OutInit(CurDevice) Then Return Fail(BASS_ERROR_INIT)
            OutInit(CurDevice) = False
        End SyncLock
        Return Fail(0, 1)
    End Function

    Public Function BASS_SetDevice(ByVal device As Integer) As Integer
        If device < 0 Or device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        If Not OutInit(device) Then Return Fail(BASS_ERROR_INIT)
        CurDevice = device
        Return Fail(0, 1)
    End Function

    Public Function BASS_GetDevice() As Integer
        If CurDevice < 0 OrElse Not OutInit(CurDevice) Then Return Fail(BASS_ERROR_INIT, -1)
        Return Fail(0, CurDevice)
    End Function

    Public Function BASS_GetInfo(ByRef info As BASS_INFO) As Integer
        If CurDevice < 0 OrElse Not OutInit(CurDevice) Then Return Fail(BASS_ERROR_INIT)
        ' Latency is always 0, whereas BASS measures it when BASS_DEVICE_LATENCY was given to
        ' BASS_Init.
        info.latency = 0
        Return Fail(0, 1)
    End Function

    Public Function BASS_GetConfig(ByVal opt As Integer) As Integer
        ' An option that was never set throws KeyNotFoundException here, where BASS returns -1 and
        ' sets an error code. The stored buffer and update-period values have no effect on the
        ' device loop, which always runs on a 10 ms sleep.
        SyncLock Lock : Return Config(opt) : End SyncLock
    End Function

    Public Function BASS_SetConfig(ByVal opt As Integer, ByVal value As Integer) As Integer
        SyncLock Lock : Config(opt) = value : End SyncLock
        Return 1
    End Function

    Public Function BASS_Start() As Integer
        Started = True
        Return 1
    End Function

    Public Function BASS_Stop() As Integer
        Started = False
        Return 1
    End Function

    Public Function BASS_RecordGetDeviceInfo(ByVal device As Integer, ByRef info As BASS_DEVICEINFO) As Integer
        If device <> 0 Then Return Fail(BASS_ERROR_DEVICE)
        info.name = DeviceNames(2)
        info.driver = IntPtr.Zero
        info.flags = BASS_DEVICE_ENABLED Or BASS_DEVICE_DEFAULT Or If(RecInit, BASS_DEVICE_INIT, 0)
        Return 1
    End Function

    Public Function BASS_RecordInit(ByVal device As Integer) As Integer
        If device <> -1 And device <> 0 Then Return Fail(BASS_ERROR_DEVICE)
        SyncLock Lock
            If RecInit Then Return Fail(BASS_ERROR_ALREADY)
            RecInit = True
        End SyncLock
        Return Fail(0, 1)
    End Function

    Public Function BASS_RecordFree() As Integer
        SyncLock Lock
            If Not RecInit Then Return Fail(BASS_ERROR_INIT)
            RecInit = False
            For Each c As BassChannel In Channels.Values
                c.Recording = False
            Next
        End SyncLock
        Return Fail(0, 1)
    End Function

    Public Function BASS_RecordSetDevice(ByVal device As Integer) As Integer
        If device <> 0 Then Return Fail(BASS_ERROR_DEVICE)
        If Not RecInit Then Return Fail(BASS_ERROR_INIT)
        Return Fail(0, 1)
    End Function

    Public Function BASS_RecordGetDevice() As Integer
        If Not RecInit Then Return Fail(BASS_ERROR_INIT, -1)
        Return Fail(0, 0)
    End Function

    ''' <summary>
    ''' proc and flags are ignored, so no callback is ever made and recording starts at once. Any
    ''' format other than 44100 Hz stereo fails with BASS_ERROR_FORMAT, where BASS records at other
    ''' rates and channel counts.
    ''' </summary>
    Public Function BASS_RecordStart(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer, ByVal proc As Integer, ByVal user As Integer) As Integer
        If Not RecInit Then Return Fail(BASS_ERROR_INIT)
        If freq <> 44100 Or chans <> 2 Then Return Fail(BASS_ERROR_FORMAT)
        Dim input As String = Environment.GetEnvironmentVariable("BASS_STUB_INPUT")
        If input <> InputName Then
            InputName = input
            InputData = If(String.IsNullOrEmpty(input), Nothing, Decode(UnixPath(input)))
        End If
        SyncLock Lock
            Return Add(New BassChannel With {.Recording = True, .Queue = New List(Of Byte)})
        End SyncLock
    End Function
#End Region

#Region "Streams"
    ''' <summary>
    ''' mem, offset and length are ignored, so memory streams and file sections are not supported.
    ''' The whole file is decoded into memory before the handle is returned.
    ''' </summary>
    Public Function BASS_StreamCreateFileEX(ByVal mem As Integer, ByVal file As String, ByVal offset As Integer, ByVal length As Integer, ByVal flags As Integer) As Integer
        file = UnixPath(file)
        If file = "" OrElse Not IO.File.Exists(file) Then Return Fail(BASS_ERROR_FILEOPEN)
        Dim data() As Byte = Decode(file)
        If data Is Nothing Then Return Fail(BASS_ERROR_FORMAT)
        SyncLock Lock
            Return Add(New BassChannel With {.Data = data, .FilePath = file, .IsDecode = (flags And BASS_STREAM_DECODE) <> 0})
        End SyncLock
    End Function

    ''' <summary>
    ''' proc is ignored and every stream becomes a push stream fed by BASS_StreamPutData, where BASS
    ''' calls a STREAMPROC unless proc is STREAMPROC_PUSH. freq and chans are ignored as well.
    ''' </summary>
    Public Function BASS_StreamCreate(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer, ByVal proc As Integer, ByVal user As Integer) As Integer
        SyncLock Lock
            Return Add(New BassChannel With {.Queue = New List(Of Byte), .IsDecode = (flags And BASS_STREAM_DECODE) <> 0})
        End SyncLock
    End Function

    Public Function BASS_StreamPutData(ByVal handle As Integer, ByVal buffer As IntPtr, ByVal length As Integer) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing OrElse c.Queue Is Nothing Then Return Fail(BASS_ERROR_HANDLE, -1)
        ' The BASS_STREAMPROC_END flag in length is not recognised: a length with it set is
        ' negative, adds nothing, and never marks the stream as ended.
        If length > 0 Then
            Dim b(length - 1) As Byte
            Marshal.Copy(buffer, b, 0, length)
            SyncLock c.Queue : c.Queue.AddRange(b) : End SyncLock
        End If
        Return c.Available()
    End Function

    Public Function BASS_StreamFree(ByVal handle As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Nothing
            If Not Channels.TryRemove(handle, c) Then Return Fail(BASS_ERROR_HANDLE)
            If c.Mixer IsNot Nothing Then c.Mixer.Sources.Remove(c)
            For Each m As BassChannel In c.Sources
                m.Mixer = Nothing
            Next
        End SyncLock
        Return Fail(0, 1)
    End Function
#End Region

#Region "Channels"
    Public Function BASS_ChannelPlay(ByVal handle As Integer, ByVal restart As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Find(handle)
            If c Is Nothing Then Return 0
            If restart <> 0 And c.Data IsNot Nothing Then c.Pos = 0
            If c.Mixer IsNot Nothing Then
                c.Paused = False
            ElseIf c.IsDecode Then
                ' For a decoding channel BASS reports BASS_ERROR_DECODE, but this stub gives
                ' BASS_ERROR_NOTAVAIL.
                Return Fail(BASS_ERROR_NOTAVAIL)
            Else
                c.Playing = True
            End If
        End SyncLock
        Return 1
    End Function

    Public Function BASS_ChannelStop(ByVal handle As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Find(handle)
            If c Is Nothing Then Return 0
            If c.Mixer IsNot Nothing Then c.Paused = True
            c.Playing = False
            c.Recording = False
        End SyncLock
        Return 1
    End Function

    Public Function BASS_ChannelUpdate(ByVal handle As Integer, ByVal length As Integer) As Integer
        ' Nothing is buffered here, unlike BASS, which fills the playback buffer; the call only
        ' checks the handle.
        Return If(Find(handle) Is Nothing, 0, 1)
    End Function

    Public Function BASS_ChannelSetDevice(ByVal handle As Integer, ByVal device As Integer) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return 0
        If device < 0 Or device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        If Not OutInit(device) Then Return Fail(BASS_ERROR_INIT)
        c.Device = device
        Return 1
    End Function

    Public Function BASS_ChannelGetData(ByVal handle As Integer, ByVal buffer As IntPtr, ByVal length As Integer) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return -1
        ' length is taken only as a plain byte count. Flags such as BASS_DATA_FFT2048 are not
        ' recognised, unlike BASS.
        If length = 0 Then Return c.Available()
        Dim b() As Byte
        SyncLock Lock
            b = c.Read(length)
        End SyncLock
        If buffer <> IntPtr.Zero Then Marshal.Copy(b, 0, buffer, b.Length)
        Return b.Length
    End Function

    ''' <summary>
    ''' mode is ignored and the length is always in bytes.
    ''' </summary>
    Public Function BASS_ChannelGetLength(ByVal handle As Integer, ByVal mode As Integer) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return -1
        If c.Data Is Nothing Then Return Fail(BASS_ERROR_NOTAVAIL, -1)
        Return c.Data.Length
    End Function

    Public Function BASS_ChannelGetPosition(ByVal handle As Integer, ByVal mode As Integer) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return -1
        Return c.Pos
    End Function

    Public Function BASS_ChannelSetPosition(ByVal handle As Integer, ByVal pos As Integer, ByVal mode As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Find(handle)
            If c Is Nothing Then Return 0
            If c.Data Is Nothing Then Return Fail(BASS_ERROR_NOTAVAIL)
            ' mode is ignored. An out-of-range position is clamped to the start or end instead of
            ' failing with BASS_ERROR_POSITION as BASS does.
            c.Pos = (Math.Max(0, Math.Min(c.Data.Length, pos)) \ 4) * 4
        End SyncLock
        Return 1
    End Function

    Public Function BASS_ChannelSeconds2Bytes(ByVal handle As Integer, ByVal pos As Double) As Integer
        If Find(handle) Is Nothing Then Return -1
        Return CInt(Math.Floor(pos * 44100)) * 4
    End Function

    Public Function BASS_ChannelBytes2Seconds(ByVal handle As Integer, ByVal pos As Integer) As Double
        If Find(handle) Is Nothing Then Return -1
        Return pos / 176400
    End Function

    Public Function BASS_ChannelSetAttribute(ByVal handle As Integer, ByVal attrib As Integer, ByVal value As Single) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return 0
        ' Only volume is supported. BASS also has attributes such as pan and sample rate, which
        ' fail here with BASS_ERROR_NOTAVAIL.
        If attrib <> BASS_ATTRIB_VOL Then Return Fail(BASS_ERROR_NOTAVAIL)
        c.Volume = value
        Return 1
    End Function

    Public Function BASS_ChannelGetAttribute(ByVal handle As Integer, ByVal attrib As Integer, ByRef value As Single) As Integer
        Dim c As BassChannel = Find(handle)
        If c Is Nothing Then Return 0
        If attrib <> BASS_ATTRIB_VOL Then Return Fail(BASS_ERROR_NOTAVAIL)
        value = c.Volume
        Return 1
    End Function

    Private Function AddEffect(ByVal handle As Integer, ByVal fx As Object, ByVal priority As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Find(handle)
            If c Is Nothing Then Return 0
            Dim i As Integer = 0
            While i < c.Effects.Count AndAlso If(TypeOf c.Effects(i) Is BassDSP, CType(c.Effects(i), BassDSP).Priority, CType(c.Effects(i), BassFX).Priority) >= priority
                i += 1
            End While
            c.Effects.Insert(i, fx)
            Return Threading.Interlocked.Increment(NextHandle)
        End SyncLock
    End Function

    Private Function RemoveEffect(ByVal handle As Integer, ByVal fxHandle As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = Find(handle)
            If c Is Nothing Then Return 0
            For Each fx As Object In c.Effects
                If If(TypeOf fx Is BassDSP, CType(fx, BassDSP).Handle, CType(fx, BassFX).Handle) = fxHandle Then
                    c.Effects.Remove(fx)
                    Return 1
                End If
            Next
        End SyncLock
        Return Fail(BASS_ERROR_HANDLE)
    End Function

    Public Function BASS_ChannelSetDSP(ByVal handle As Integer, ByVal proc As IntPtr, ByVal user As Integer, ByVal priority As Integer) As Integer
        Dim d As New BassDSP With {.User = user, .Priority = priority, .Proc = CType(Marshal.GetDelegateForFunctionPointer(proc, GetType(DSPPROC)), DSPPROC)}
        d.Handle = AddEffect(handle, d, priority)
        Return d.Handle
    End Function

    Public Function BASS_ChannelRemoveDSP(ByVal handle As Integer, ByVal dsp As Integer) As Integer
        Return RemoveEffect(handle, dsp)
    End Function

    Public Function BASS_ChannelSetFX(ByVal handle As Integer, ByVal type As Integer, ByVal priority As Integer) As Integer
        Dim fx As New BassFX With {.Type = type, .Priority = priority}
        Select Case type
            Case BASS_FX_DX8_ECHO : fx.Params = New BASS_DX8_ECHO With {.fWetDryMix = 50, .fFeedback = 50, .fLeftDelay = 500, .fRightDelay = 500}
            Case BASS_FX_DX8_REVERB : fx.Params = New BASS_DX8_REVERB With {.fReverbMix = -10, .fReverbTime = 1000, .fHighFreqRTRatio = 0.001}
            Case BASS_FX_DX8_PARAMEQ : fx.Params = New BASS_DX8_PARAMEQ With {.fCenter = 8000, .fBandwidth = 12}
            ' Any other effect type gives BASS_ERROR_NOTAVAIL, where BASS gives
            ' BASS_ERROR_ILLTYPE.
            Case Else : Return Fail(BASS_ERROR_NOTAVAIL)
        End Select
        fx.Handle = AddEffect(handle, fx, priority)
        Return fx.Handle
    End Function

    Public Function BASS_FXSetParameters(ByVal handle As Integer, ByVal par As Object) As Integer
        SyncLock Lock
            For Each c As BassChannel In Channels.Values
                For Each fx As Object In c.Effects
                    If TypeOf fx Is BassFX AndAlso CType(fx, BassFX).Handle = handle Then
                        If par.GetType() IsNot CType(fx, BassFX).Params.GetType() Then Return Fail(BASS_ERROR_FORMAT)
                        CType(fx, BassFX).Params = par
                        Return Fail(0, 1)
                    End If
                Next
            Next
        End SyncLock
        Return Fail(BASS_ERROR_HANDLE)
    End Function

    Public Function BASS_ChannelRemoveFX(ByVal handle As Integer, ByVal fx As Integer) As Integer
        Return RemoveEffect(handle, fx)
    End Function
#End Region
End Module

Public Module BASSmix
    ''' <summary>
    ''' freq and chans are ignored, so the mixer always runs at 44100 Hz stereo, whereas BASSmix
    ''' creates the mixer in the requested format.
    ''' </summary>
    Public Function BASS_Mixer_StreamCreate(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer) As Integer
        SyncLock Lock
            Dim c As New BassChannel With {.IsMixer = True, .IsDecode = (flags And BASS_STREAM_DECODE) <> 0}
            Return BASSMain.Add(c)
        End SyncLock
    End Function

    Public Function BASS_Mixer_StreamAddChannel(ByVal handle As Integer, ByVal channel As Integer, ByVal flags As Integer) As Integer
        SyncLock Lock
            Dim m As BassChannel = BASSMain.Find(handle), c As BassChannel = BASSMain.Find(channel)
            ' Any channel is accepted as a source, where BASSmix accepts only decoding channels
            ' and fails with BASS_ERROR_DECODE. flags such as BASS_MIXER_CHAN_PAUSE are ignored.
            If m Is Nothing OrElse c Is Nothing OrElse Not m.IsMixer Then Return BASSMain.Fail(BASS_ERROR_HANDLE)
            If c.Mixer IsNot Nothing Then c.Mixer.Sources.Remove(c)
            c.Mixer = m
            c.Paused = False
            m.Sources.Add(c)
        End SyncLock
        Return 1
    End Function

    Public Function BASS_Mixer_ChannelRemove(ByVal handle As Integer) As Integer
        SyncLock Lock
            Dim c As BassChannel = BASSMain.Find(handle)
            If c Is Nothing OrElse c.Mixer Is Nothing Then Return BASSMain.Fail(BASS_ERROR_HANDLE)
            c.Mixer.Sources.Remove(c)
            c.Mixer = Nothing
        End SyncLock
        Return 1
    End Function
End Module

Public Module BASSWMA
    Private ReadOnly Encoders As New ConcurrentDictionary(Of Integer, Process)

    Public Function BASS_WMA_EncodeOpenFile(ByVal freq As Integer, ByVal chans As Integer, ByVal flags As Integer, ByVal bitrate As Integer, ByVal file As String) As Integer
        file = UnixPath(file)
        Try
            IO.File.Create(file).Close()
        Catch ex As Exception
            Return 0
        End Try
        Dim p As Process = StartTool("ffmpeg", "-nostdin -v quiet -y -f s16le -ar " & freq & " -ac " & chans & " -i pipe:0 -c:a wmav2 -b:a " & bitrate & " -f asf """ & file & """", True)
        Dim h As Integer = Threading.Interlocked.Increment(NextEncoder)
        Encoders(h) = p
        Return h
    End Function
    Private NextEncoder As Integer = &H20000

    Public Function BASS_WMA_EncodeWrite(ByVal handle As Integer, ByVal buffer As IntPtr, ByVal length As Integer) As Integer
        Dim p As Process = Nothing
        If Not Encoders.TryGetValue(handle, p) OrElse length < 0 Then Return 0
        Dim b(length - 1) As Byte
        Marshal.Copy(buffer, b, 0, length)
        p.StandardInput.BaseStream.Write(b, 0, length)
        Return 1
    End Function

    Public Sub BASS_WMA_EncodeClose(ByVal handle As Integer)
        Dim p As Process = Nothing
        If Not Encoders.TryRemove(handle, p) Then Exit Sub
        p.StandardInput.Close()
        p.WaitForExit()
    End Sub
End Module

Public Module TAGS
    Private LastTag As IntPtr
    Private ReadOnly Names As New Dictionary(Of String, String) From {{"TITL", "title"}, {"ARTI", "artist"}, {"ALBM", "album"}, {"GNRE", "genre"}, {"YEAR", "date"}, {"CMNT", "comment"}, {"TRCK", "track"}, {"COMP", "composer"}, {"COPY", "copyright"}}

    ''' <summary>Expands the format's %TITL-style fields and %IFV2(a,b,c) from the stream's file tags.</summary>
    Public Function TAGS_Read(ByVal handle As Integer, ByVal fmt As String) As IntPtr
        ' Only the nine %-fields in Names and %IFV2 are expanded. Any other field or function of
        ' tags.dll is copied through as plain text.
        Dim c As BassChannel = BASSMain.Find(handle)
        If c Is Nothing OrElse c.FilePath Is Nothing Then Return IntPtr.Zero
        If c.Tags Is Nothing Then
            c.Tags = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim p As Process = StartTool("ffprobe", "-v quiet -show_entries format_tags:stream_tags -of default=nw=1 """ & c.FilePath & """", False)
            For Each line As String In Split(p.StandardOutput.ReadToEnd(), vbLf)
                Dim i As Integer = InStr(line, "=")
                If line.StartsWith("TAG:") And i > 0 Then c.Tags(Mid(line, 5, i - 5)) = Mid(line, i + 1)
            Next
            p.WaitForExit()
        End If
        Dim pos As Integer = 0
        SyncLock Lock
            Marshal.FreeHGlobal(LastTag)
            LastTag = Marshal.StringToHGlobalAnsi(Expand(c.Tags, fmt, pos, ""))
            Return LastTag
        End SyncLock
    End Function

    Private Function Expand(ByVal tags As Dictionary(Of String, String), ByVal fmt As String, ByRef pos As Integer, ByVal stops As String) As String
        Dim result As String = ""
        While pos < fmt.Length AndAlso stops.IndexOf(fmt(pos)) < 0
            If String.CompareOrdinal(fmt, pos, "%IFV2(", 0, 6) = 0 Then
                Dim args(2) As String
                pos += 6
                For i As Integer = 0 To 2
                    args(i) = Expand(tags, fmt, pos, If(i < 2, ",", ")"))
                    pos += 1
                Next
                result &= If(Trim(args(0)) <> "", args(1), args(2))
            ElseIf fmt(pos) = "%"c AndAlso pos + 5 <= fmt.Length AndAlso Names.ContainsKey(fmt.Substring(pos + 1, 4)) Then
                Dim value As String = Nothing
                tags.TryGetValue(Names(fmt.Substring(pos + 1, 4)), value)
                result &= value
                pos += 5
            Else
                result &= fmt(pos)
                pos += 1
            End If
        End While
        Return result
    End Function
End Module
