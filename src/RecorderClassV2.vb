' Records audio from a BASS input device and encodes it to a WMA file on two background threads.
' InitRecording opens the device and encoder, starts capture and works out how many leading bytes
' to drop; Start then launches the reader and encoder threads. The reader thread polls the
' recording channel and copies blocks into unmanaged buffers. It hands each full buffer over
' through a keyed collection guarded by threadLock, and the encoder thread takes them oldest
' first, writes them to the file and frees their memory. Stop halts the channel, aborts the reader
' so it queues what remains, lets the encoder empty the queue, then frees the device and closes
' the file; calls go InitRecording, Start, Stop.
Imports System.Runtime.InteropServices
Public Class RecorderClassV2

    'file options
    Public Filename As String
    ''' <summary>
    ''' Sample rate in Hz, given to both the encoder and BASS_RecordStart and used to turn
    ''' milliseconds into byte counts.
    ''' </summary>
    Public Freq As Int32 = 0
    Public Channels As Int32 = 2

    'encode options
    Const BufferSize As Int32 = 20000
    ''' <summary>
    ''' Default capacity of each unmanaged block; a block is made larger only when a single read
    ''' exceeds it.
    ''' </summary>
    Const EncBufferSize As Int32 = 1000000
    Public BitRate As Int32 = 128000

    'rec options
    Public RecorderThreadCOUNTER As Int32
    Public RmsL As Int32
    Public RmsR As Int32
    ''' <summary>
    ''' -1 passed to BASS_RecordInit selects the default input device.
    ''' </summary>
    Private DeviceN As Int32 = -1

    'state
    Dim isRecording As Boolean = False
    Dim initialized As Boolean = False
    Private InitError As String
    ''' <summary>
    ''' Bytes at the start of the capture that the reader thread drops before keeping any audio;
    ''' built up in InitRecording and again in Start.
    ''' </summary>
    Private BytesToDiscard As Int32

    'bass stuff
    Dim recHandle As Int32
    Dim encHandle As Int32

    'thread
    Dim wThread As System.Threading.Thread
    Dim encThread As System.Threading.Thread
    ''' <summary>
    ''' threadLock guards EncBuffersCol between the two threads; EncThreadLock guards EncEndThread.
    ''' </summary>
    Dim threadLock As New Object
    Dim EncBuffer As RecorderBuffer_Class
    ''' <summary>
    ''' Full blocks waiting for the encoder, keyed by Str(ID); once a block is queued, the encoder
    ''' thread owns its memory and frees it.
    ''' </summary>
    Dim EncBuffersCol As New Microsoft.VisualBasic.Collection
    Dim EncEndThread As Boolean
    Dim EncThreadLock As New Object




    ''' <summary>
    ''' The setter ignores its value, so the text can only be read.
    ''' </summary>
    Public Property GetInitError() As String
        Get
            Return InitError
        End Get
        Set(ByVal value As String)

        End Set
    End Property


    Public Property InputDeviceN() As Int32
        Get
            Return DeviceN
        End Get
        Set(ByVal value As Int32)
            ' Changes are ignored while recording, so DeviceN keeps naming the device in use.
            If isRecording = False Then
                DeviceN = value
            End If

        End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal wFilename As String, ByVal wFreq As Int32, ByVal wChannels As Int32, ByVal wDeviceN As Int32)
        Filename = wFilename
        Freq = wFreq
        Channels = wChannels
        DeviceN = wDeviceN
    End Sub

    ''' <summary>
    ''' Returns True only when the device, the encoder and the capture all start; every failure
    ''' falls through to the default False with the reason in InitError, and a call while recording
    ''' returns False at once.
    ''' </summary>
    Public Function InitRecording() As Boolean
        If isRecording = True Then
            Exit Function
        End If

        EncBuffersCol.Clear()
        EncBuffer = New RecorderBuffer_Class(EncBufferSize)
        ' A Thread can be started only once, so each recording gets new ones.
        wThread = New System.Threading.Thread(AddressOf RecorderThread)
        encThread = New System.Threading.Thread(AddressOf EncoderThreadPROC)
        encThread.Priority = System.Threading.ThreadPriority.BelowNormal
        EncEndThread = False

        Dim res As Boolean = False

        If BASS_RecordInit(DeviceN) <> 0 Then

            'Set recording device
            BASS_RecordSetDevice(DeviceN)

            'open encoder
            encHandle = BASS_WMA_EncodeOpenFile(Freq, Channels, 8192, BitRate, Filename)
            If encHandle <> 0 Then
                Dim bassinfo As BASS_INFO
                BASS_GetInfo(bassinfo)
                Dim t As Integer = BASS_GetConfig(BASS_CONFIG_BUFFER)
                BytesToDiscard = (bassinfo.latency + t) * Freq / 1000 * Channels * 2

                ' Latency is in milliseconds, and Freq / 1000 samples per millisecond times 2 bytes
                ' per 16-bit sample gives bytes. For example, 20 ms stereo at 44100 Hz is
                ' 20 * 44.1 * 2 * 2 = 3528 bytes.
                BytesToDiscard = (bassinfo.latency) * Freq / 1000 * Channels * 2

                'start recording
                recHandle = BASS_RecordStart(Freq, Channels, 0, 0, 0)

                If recHandle <> 0 Then

                    'temp fix for bass_recordstart error
                    BASS_RecordSetDevice(DeviceN)

                    'get the time before reading
                    Dim start As Double = DateAndTime.Timer()
                    'check when device starts returning audio
                    Dim i As Int32
                    ' A zero length returns the number of bytes buffered; the loop spins until
                    ' that is nonzero, so the time the device takes to deliver audio can be added
                    ' to the discard count.
                    Do
                        i = BASS_ChannelGetData(recHandle, 0, 0)
                    Loop While i = 0

                    'calculate bytes to discard (the wait in milliseconds, at most one second)
                    Dim TimeDiff As Double = (DateAndTime.Timer() - start) * 1000
                    TimeDiff = UTIL_FixValue(TimeDiff, 0, 1000)
                    ' Example: a 50 ms wait at 44100 Hz stereo gives 50 * 44.1 * 2 * 2 = 8820
                    ' bytes, already a multiple of 4, so it is added unchanged.
                    BytesToDiscard = BytesToDiscard + util_FixByteNumber(TimeDiff * Freq / 1000 * Channels * 2)

                    initialized = True

                    Return True
                Else
                    ' Only the listed codes set InitError; any other code leaves its previous
                    ' text.
                    Dim errCode As Int32 = BASS_ErrorGetCode()
                    If errCode = BASS_ERROR_INIT Then
                        InitError = "BASS_ERROR_INIT: BASS_RecordInit has not been successfully called."
                    ElseIf errCode = BASS_ERROR_ALREADY Then
                        InitError = "BASS_ERROR_ALREADY: Recording is already in progress."
                    ElseIf errCode = BASS_ERROR_NOTAVAIL Then
                        InitError = "BASS_ERROR_NOTAVAIL: The recording device is not available. " + vbCrLf _
                        + "Another application may already be recording with it, or it could be a half-duplex device and is currently being used for playback."
                    ElseIf errCode = BASS_ERROR_FORMAT Then
                        InitError = "BASS_ERROR_FORMAT: The specified format is not supported. " + vbCrLf + CStr(Freq) + " Hz 16 bits"
                    ElseIf errCode = BASS_ERROR_MEM Then
                        InitError = " BASS_ERROR_MEM: There is insufficent memory."
                    ElseIf errCode = BASS_ERROR_UNKNOWN Then
                        InitError = "BASS_ERROR_UNKNOWN"
                    End If
                    ' Closes the encoder and frees the recording device on failure so that
                    ' InitRecording can be called again.
                    BASS_WMA_EncodeClose(encHandle)
                    BASS_RecordFree()
                End If
            Else
                ' The device is released so a later InitRecording can open it again.
                BASS_RecordFree()
                InitError = "Error initializing encoder"
            End If
        Else
            ' No device was opened on this path, so nothing needs freeing.
            Dim errCode As Int32 = BASS_ErrorGetCode()
            If errCode = BASS_ERROR_DX Then
                InitError = "A sufficient version of DirectX is not installed."
            ElseIf errCode = BASS_ERROR_ALREADY Then
                InitError = "The device has already been initialized. Call BASS_RecordFree first."
            ElseIf errCode = BASS_ERROR_DEVICE Then
                InitError = "The device number specified is invalid."
            ElseIf errCode = BASS_ERROR_DRIVER Then
                InitError = "There is no available device driver."
            End If

        End If

    End Function

    Public Sub Start()

        If initialized = False Then
            Exit Sub
        End If

        isRecording = True
        ' Bytes buffered since InitRecording returned are added, so audio captured before Start is
        ' dropped too; each Thread object can start only once, so Start needs a fresh
        ' InitRecording each time.
        BytesToDiscard = BASS_ChannelGetData(recHandle, 0, 0) + BytesToDiscard
        wThread.Start()

        encThread.Start()

    End Sub
    ''' <summary>
    ''' Polls without pause: first drops BytesToDiscard, then moves audio into EncBuffer in blocks
    ''' of more than BufferSize bytes, queuing EncBuffer once a read no longer fits; it leaves the
    ''' loop only through the abort handler.
    ''' </summary>
    Private Sub RecorderThread()
        Dim DiscardBytes As Boolean = True
        RecorderThreadCOUNTER = 0
        ' Under 12 bytes the discard phase is skipped entirely.
        If BytesToDiscard < 12 Then
            DiscardBytes = False
        End If

        While True
            'get size

            Try
                Dim tSize As Int32 = BASS_ChannelGetData(recHandle, 0, 0)

                If DiscardBytes = True Then
                    ' Waits until more than the discard count is buffered so one read drops it
                    ' whole; with no destination given, those bytes go into no block.
                    If tSize > BytesToDiscard Then
                        DiscardBytes = False
                        BASS_ChannelGetData(recHandle, 0, BytesToDiscard)
                    End If

                ElseIf tSize > BufferSize Then

                    ' Reads only once more than BufferSize bytes are waiting, so each read takes
                    ' one large block.
                    ' The comparison is strict, so the current buffer always keeps at least one
                    ' free byte.
                    If tSize < EncBuffer.FreeSpace Then

                        ' Reads straight into unmanaged memory at the write position, and the
                        ' level routine gets the same address and size before the position moves
                        ' on.
                        BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, tSize)
                        'calculate DSP
                        GetLevelDSP(0, recHandle, EncBuffer.WriteAddress, tSize, 0)
                        EncBuffer.IncrementBytesWritten(tSize)
                    Else
                        ' Queued under threadLock because the encoder thread enumerates and
                        ' removes from the collection at the same time; Str gives keys such as "
                        ' 7", and Remove uses the same form.
                        SyncLock (threadLock)
                            EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                        End SyncLock

                        ' Example: a 1,200,000-byte read exceeds 1,000,000, so the new block gets
                        ' 1,210,000 bytes and the read still fits.
                        Dim T As Int32 = EncBufferSize
                        If tSize > EncBufferSize Then
                            T = tSize + 10000
                        End If

                        EncBuffer = New RecorderBuffer_Class(T)
                        BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, tSize)
                        EncBuffer.IncrementBytesWritten(tSize)
                    End If
                End If

            Catch ex As Threading.ThreadAbortException
                ' Reached when Stop aborts this thread after stopping the channel, so tSize is
                ' what remains buffered; the partial block is queued, then the remainder goes into
                ' its own block, and the thread ends after the handler.
                Dim tSize As Int32 = BASS_ChannelGetData(recHandle, 0, 0)

                'loop and empty encode buffer
                SyncLock (threadLock)
                    EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                End SyncLock
                'encode one more time last data recorded
                If tSize > 0 Then
                    EncBuffer = New RecorderBuffer_Class(tSize + 1000)
                    BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, tSize)
                    EncBuffer.IncrementBytesWritten(tSize)
                    SyncLock (threadLock)
                        EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                    End SyncLock

                End If
                Exit While
            End Try

        End While
    End Sub
    ''' <summary>
    ''' Each pass takes the lowest-ID queued block, so blocks are encoded in the order they were
    ''' filled; if blocks 4 and 3 are queued, 3 goes first.
    ''' </summary>
    Private Sub EncoderThreadPROC()

        Dim EndThread As Boolean = False
        While EndThread = False

            'find a buffer to use
            Dim Buf As RecorderBuffer_Class = Nothing
            SyncLock (threadLock)
                For Each item As RecorderBuffer_Class In EncBuffersCol
                    If Buf Is Nothing Then
                        Buf = item
                    Else
                        If Buf.ID > item.ID Then
                            Buf = item
                        End If
                    End If
                Next
                If Buf Is Nothing = False Then
                    EncBuffersCol.Remove(Str(Buf.ID))
                End If

            End SyncLock

            'encode the buffer

            If Buf Is Nothing = False Then
                ' Encoding runs outside threadLock so the reader can keep queuing; the block was
                ' removed from the collection, so freeing it here leaves no other reference to its
                ' memory.
                BASS_WMA_EncodeWrite(encHandle, Buf.ReadAddress, Buf.BytesWritten)
                Marshal.FreeHGlobal(Buf.ReadAddress)
            End If
            ' The stop flag is read first and the queue checked after, so the thread ends only
            ' once the flag is set and no blocks remain.
            SyncLock (EncThreadLock)
                EndThread = EncEndThread
            End SyncLock
            SyncLock (threadLock)
                If EncBuffersCol.Count > 0 Then
                    EndThread = False
                End If
            End SyncLock
        End While
    End Sub
    ''' <summary>
    ''' If no recording channel was opened, the ByRef arguments keep the values they came in with.
    ''' </summary>
    Public Sub GetRMS(ByRef rmsL As Int32, ByRef rmsR As Int32)

        If recHandle <> 0 Then
            GetRMSLevel(recHandle, rmsL, rmsR)
        End If

    End Sub
    Public Sub [Stop]()

        If initialized = True Then
            ' The channel is stopped before the threads are stopped; the device is freed after
            ' them, once the abort handler has read the pending data.
            BASS_ChannelStop(recHandle)
        End If

        If isRecording Then
            'stop reading audio data
            wThread.Abort()
            ' Waits up to one second for the abort handler to queue the last data; the encoder is
            ' told to end only afterwards, so it still encodes those blocks, and its Join has no
            ' timeout.
            wThread.Join(1000)

            'stop encoding
            SyncLock (EncThreadLock)
                EncEndThread = True
            End SyncLock
            encThread.Join()
            isRecording = False
        End If

        ' Runs even when Start never did, so an initialized but unstarted recorder still releases
        ' the device and closes its file.
        If initialized = True Then
            BASS_RecordFree()
            'save any data in encode buffer
            BASS_WMA_EncodeClose(encHandle)
            initialized = False
        End If

    End Sub

    ''' <summary>
    ''' CInt rounds halves to even: 3530 / 4 = 882.5 becomes 882, giving 3528, while 3531 / 4 =
    ''' 882.75 becomes 883, giving 3532; the result is always a multiple of 4.
    ''' </summary>
    Private Function util_FixByteNumber(ByVal byteNumber As Int32) As Int32
        If byteNumber Mod 4 <> 0 Then
            Return CInt(byteNumber / 4) * 4
        Else : Return byteNumber
        End If
    End Function

    ''' <summary>
    ''' Wraps one AllocHGlobal block and a write position but never frees it; the encoder thread
    ''' frees it through ReadAddress. IDs come from a shared counter that rises with each new block,
    ''' giving both the encode order and the collection key.
    ''' </summary>
    Private Class RecorderBuffer_Class
        Private Shared IdCounter As Int32 = 0
        Private wID As Int32
        Private buffer As IntPtr
        Private wBytesWritten As Int32 = 0
        Private wbufferSize As Int32

        Public ReadOnly Property BytesWritten() As Int32
            Get
                Return wBytesWritten
            End Get
        End Property

        Public ReadOnly Property ID() As Int32
            Get
                Return wID
            End Get
        End Property

        Public ReadOnly Property FreeSpace() As Int32
            Get
                Return wbufferSize - wBytesWritten
            End Get
        End Property


        ''' <summary>
        ''' Addresses travel as IntPtr, so they stay whole in a 64-bit process.
        ''' </summary>
        Public ReadOnly Property WriteAddress() As IntPtr
            Get
                ' IntPtr plus Int32 gives the address of the first unwritten byte.
                Return buffer + wBytesWritten
            End Get
        End Property
        Public ReadOnly Property ReadAddress() As IntPtr
            Get
                Return buffer
            End Get
        End Property

        ''' <summary>
        ''' Not checked against the capacity, so callers must keep the total within the size given
        ''' to New.
        ''' </summary>
        Public Sub IncrementBytesWritten(ByVal BytesWritten As Int32)
            wBytesWritten += BytesWritten
        End Sub
        Public Sub New(ByVal BufferSize As Int32)
            buffer = Marshal.AllocHGlobal(BufferSize)
            wbufferSize = BufferSize
            wID = IdCounter
            IdCounter += 1
        End Sub
    End Class


End Class
