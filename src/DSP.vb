Imports System.Runtime.InteropServices

''' <summary>
''' The functions of the program's dsp.dll: DSP procedures that work in place on 16-bit stereo
''' buffers, and the level store that GetRMSLevel reads.
''' </summary>
Public Module DSP
    ''' <summary>
    ''' Keyed by the channel value BASS passes to GetLevelDSP, each entry holds the last left and
    ''' right RMS. Every access is under SyncLock Levels, because the DSP callback writes here while
    ''' GetRMSLevel may be reading.
    ''' </summary>
    Private ReadOnly Levels As New Dictionary(Of Integer, Integer())
    ''' <summary>
    ''' These are module fields so the delegates live as long as the program. The pointers from the
    ''' get_..._memaddress functions stay valid only while their delegate is not collected.
    ''' </summary>
    Private ReadOnly LevelProc As DSPPROC = AddressOf GetLevelDSP
    Private ReadOnly GainProc As DSPPROC = AddressOf GainDSP
    Private ReadOnly MakeMonoProc As DSPPROC = AddressOf MakeMonoDSP
    Private ReadOnly VoiceRemovalProc As DSPPROC = AddressOf VoiceRemovalDSP

    ''' <summary>
    ''' length is in bytes and each sample takes two, so 4096 bytes give 2048 samples, which is 1024
    ''' left and right pairs.
    ''' </summary>
    Private Function ReadSamples(ByVal buffer As IntPtr, ByVal length As Integer) As Short()
        Dim s(length \ 2 - 1) As Short
        Marshal.Copy(buffer, s, 0, s.Length)
        Return s
    End Function

    Private Sub WriteSamples(ByVal s() As Short, ByVal buffer As IntPtr)
        Marshal.Copy(s, 0, buffer, s.Length)
    End Sub

    ''' <summary>
    ''' Rounds to the nearest whole number, with halves going to even, then clamps to 16 bits:
    ''' 40000.4 gives 32767 and 2.5 gives 2.
    ''' </summary>
    Private Function ClipSample(ByVal v As Double) As Short
        Return CShort(Math.Max(-32768, Math.Min(32767, Math.Round(v))))
    End Function

    ''' <summary>Stores the RMS of the left and right samples of the buffer for the channel.</summary>
    Public Sub GetLevelDSP(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        Dim s() As Short = ReadSamples(buffer, length)
        ' A buffer without a full pair leaves the stored level as it was.
        If s.Length < 2 Then Exit Sub
        Dim sum(1) As Double
        ' Samples are interleaved, with left at even indexes and right at odd ones.
        For i As Integer = 0 To s.Length - 2 Step 2
            sum(0) += CDbl(s(i)) * s(i)
            sum(1) += CDbl(s(i + 1)) * s(i + 1)
        Next
        ' Example: left samples 3 and -4 sum to 25 over 2 frames; sqrt(12.5) is about 3.54, which
        ' is stored as 4.
        Dim frames As Integer = s.Length \ 2
        SyncLock Levels
            ' A new array replaces the old one rather than being changed, so the array GetRMSLevel
            ' reads after the lock never changes under it.
            Levels(channel) = {CInt(Math.Sqrt(sum(0) / frames)), CInt(Math.Sqrt(sum(1) / frames))}
        End SyncLock
    End Sub

    Public Sub GetRMSLevel(ByVal StreamHandle As Integer, ByRef levelLeft As Integer, ByRef levelRight As Integer)
        Dim level() As Integer = Nothing
        SyncLock Levels
            ' A handle with no stored level yet reads as 0, 0.
            If Not Levels.TryGetValue(StreamHandle, level) Then level = {0, 0}
        End SyncLock
        levelLeft = level(0)
        levelRight = level(1)
    End Sub

    ''' <summary>Multiplies every sample by user / 10000.</summary>
    Public Sub GainDSP(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        Dim s() As Short = ReadSamples(buffer, length)
        For i As Integer = 0 To s.Length - 1
            ' user 5000 gives a factor of 0.5, so 1000 becomes 500; user 20000 doubles, so 20000
            ' clips to 32767.
            s(i) = ClipSample(s(i) * (user / 10000))
        Next
        WriteSamples(s, buffer)
    End Sub

    ''' <summary>Copies the left (user 0) or right (user 1) channel to both sides.</summary>
    Public Sub MakeMonoDSP(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        Dim s() As Short = ReadSamples(buffer, length)
        For i As Integer = 0 To s.Length - 2 Step 2
            ' user 0 copies left onto right, and user 1 copies right onto left.
            s(i + 1 - user) = s(i + user)
        Next
        WriteSamples(s, buffer)
    End Sub

    ''' <summary>Takes user percent of each side out of the other: L - kR, R - kL.</summary>
    Public Sub VoiceRemovalDSP(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        Dim s() As Short = ReadSamples(buffer, length)
        Dim k As Double = user / 100
        For i As Integer = 0 To s.Length - 2 Step 2
            ' Both samples are taken before either is written, so the right side uses the original
            ' left. With user 100, l 1000 and r 600 give 400 and -400.
            Dim l As Short = s(i), r As Short = s(i + 1)
            s(i) = ClipSample(l - k * r)
            s(i + 1) = ClipSample(r - k * l)
        Next
        WriteSamples(s, buffer)
    End Sub

    Public Function get_GetLevelDSP_memaddress() As IntPtr
        Return Marshal.GetFunctionPointerForDelegate(LevelProc)
    End Function

    Public Function get_GainDSP_memaddress() As IntPtr
        Return Marshal.GetFunctionPointerForDelegate(GainProc)
    End Function

    Public Function get_MakeMonoDSP_memaddress() As IntPtr
        Return Marshal.GetFunctionPointerForDelegate(MakeMonoProc)
    End Function

    Public Function get_VoiceRemovalDSP_memaddress() As IntPtr
        Return Marshal.GetFunctionPointerForDelegate(VoiceRemovalProc)
    End Function
End Module
