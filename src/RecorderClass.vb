Option Strict On
Option Explicit On


''' <summary>
''' Records a BASS input device into a WMA file. Call InitRecording, then Start, then Stop.
''' </summary>
Public Class RecorderClass
    Public Filename As String
    Public Freq As Integer = 0
    Public Channels As Integer = 2
    Private Const BufferSize As Integer = 20000
    Public BitRate As Integer = 128000
    Public RecorderThreadCOUNTER As Integer
    Public RmsL As Integer
    Public RmsR As Integer


#Region "DLL imports"
#End Region

    Private DeviceN As Integer = -1 'XXX this purposedly wrong parameter is to trigger an exception in case the device number is wrong

    Public Property GetInitError() As String
        Get
            Return InitError
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property InputDeviceN() As Integer
        Get
            Return DeviceN
        End Get
        Set(ByVal value As Integer)
            ' Device changes are ignored while recording.
            If Not isRecording Then
                DeviceN = value
            End If
        End Set
    End Property


    Public Sub New()

    End Sub

    Public Sub New(ByVal wFilename As String, ByVal wFreq As Integer, ByVal wChannels As Integer, ByVal wDeviceN As Integer)
        Filename = wFilename
        Freq = wFreq
        Channels = wChannels
        DeviceN = wDeviceN
    End Sub

    Private isRecording As Boolean = False
    Private initialized As Boolean = False
    Private InitError As String
    Private BytesToDiscard As Integer
    Private recHandle, encHandle As Integer
    ''' <summary>
    ''' A Thread can be started only once, so each RecorderClass instance records only once.
    ''' </summary>
    Private wThread As New System.Threading.Thread(AddressOf RecorderThread)


    'Funzione di inizializzazione, da chiamare prima di Start. La chiamo
    'a parte perch? cos? posso evitare di sporcare il main ,scrivendo
    'forse MsgBox qui dentro. Cosi inoltre il main sapper? dire all'utente
    'quals? l'errore che ? stato generato dall'inzializzazione e magari anche suggerire
    'come sistemarlo
    Public Function InitRecording() As Boolean
        ' Returns False here and on every failure path. InitError holds the reason, and it stays
        ' Nothing for error codes not listed.
        If isRecording Then Return Nothing
        If BASS_RecordInit(DeviceN) <> 0 Then
            BASS_RecordSetDevice(DeviceN)

            'Initializes the encoding
            encHandle = BASS_WMA_EncodeOpenFile(Freq, Channels, 8192, BitRate, Filename)

            If encHandle <> 0 Then 'If returns true, encoder initialized OK

                Dim inf As BASS_INFO
                Dim conf As Integer

                BASS_GetInfo(inf)
                conf = BASS_GetConfig(BASS_CONFIG_BUFFER)
                BytesToDiscard = CInt((inf.latency + conf) * 44.1 * Channels * 2)
                ' Only the device latency is used. Example: 50 ms stereo gives 50 * 44.1 * 2 * 2 =
                ' 8820 bytes. This assumes 44.1 kHz 16-bit whatever Freq is.
                BytesToDiscard = CInt(inf.latency * 44.1 * Channels * 2)

                'Try to start recording Streamhandle used is 0. Parameter BytesToDiscard is ignored
                recHandle = BASS_RecordStart(Freq, Channels, 0, Nothing, Nothing)

                If recHandle <> 0 Then 'If returns true, recording is started
                    BASS_RecordSetDevice(DeviceN)

                    'Gets the first available samples
                    Dim l As Integer
                    ' Waits until the device delivers its first data. It blocks for as long as
                    ' none arrives.
                    Do
                        l = BASS_ChannelGetData(recHandle, Nothing, Nothing)
                    Loop Until l <> 0

                    initialized = True
                    Return True
                Else
                    Select Case BASS_ErrorGetCode()
                        Case BASS_ERROR_INIT
                            InitError = "BASS_ERROR_INIT: BASS_RecordInit has not been successfully called."
                        Case BASS_ERROR_ALREADY
                            InitError = "BASS_ERROR_ALREADY: Recording is already in progress."
                        Case BASS_ERROR_NOTAVAIL
                            InitError = "BASS_ERROR_NOTAVAIL: The recording device is not available. " & vbCrLf & _
                                        "Another application may already be recording with it, or it could be a " & _
                                        "half-duplex device and is currently being used for playback."
                        Case BASS_ERROR_FORMAT
                            InitError = "BASS_ERROR_FORMAT: The specified format is not supported. " & vbCrLf & _
                                        Freq & " Hz 16 bits"
                        Case BASS_ERROR_MEM
                            InitError = " BASS_ERROR_MEM: There is insufficent memory."
                        Case BASS_ERROR_UNKNOWN
                            InitError = "BASS_ERROR_UNKNOWN"
                    End Select

                    ' The encoder is closed and the recording device released on failure so
                    ' InitRecording can be called again.
                    BASS_WMA_EncodeClose(encHandle)
                    BASS_RecordFree()


                End If
            Else
                BASS_RecordFree()
                InitError = "Error initializing encoder"
            End If
        Else
            Select Case BASS_ErrorGetCode()
                Case BASS_ERROR_DX
                    InitError = "A sufficient version of DirectX is not installed."
                Case BASS_ERROR_ALREADY
                    InitError = "The device has already been initialized. Call BASS_RecordFree first."
                Case BASS_ERROR_DEVICE
                    InitError = "The device number specified is invalid."
                Case BASS_ERROR_DRIVER
                    InitError = "There is no available device driver."
            End Select
        End If

    End Function

    Public Sub Start()
        If Not initialized Then Exit Sub 'We are trying to use a non-initialized recorder

        isRecording = True
        ' Data already buffered before Start is added to the discard count, so it is dropped too.
        BytesToDiscard += BASS_ChannelGetData(recHandle, IntPtr.Zero, 0) 'Gets the first available samples
        Me.wThread.Start()
    End Sub

    Private Sub RecorderThread()
        Dim NeedsToDiscard As Boolean = True
        Dim SizeRemaining As Integer
        Dim b As IntPtr  'Pointer to buffer containing samples

        RecorderThreadCOUNTER = 0

        ' The only way out is the ThreadAbortException raised by Stop. The loop polls without
        ' sleeping.
        Do
            Try

                SizeRemaining = BASS_ChannelGetData(recHandle, Nothing, Nothing)

                If NeedsToDiscard Then
                    ' Waits until more than BytesToDiscard bytes are buffered, then reads exactly
                    ' that many and drops them.
                    If SizeRemaining > BytesToDiscard Then
                        'Buttiamo via BytesToDiscard
                        NeedsToDiscard = False

                        b = Runtime.InteropServices.Marshal.AllocHGlobal(BytesToDiscard + 10)
                        BASS_ChannelGetData(recHandle, b, BytesToDiscard)
                        Runtime.InteropServices.Marshal.FreeHGlobal(b)
                    End If
                Else
                    ' Reads only once more than BufferSize bytes are queued, then takes everything
                    ' available at that moment.
                    If SizeRemaining > BufferSize Then
                        Dim getsize As Integer
                        Dim Buffer As IntPtr

                        getsize = BASS_ChannelGetData(recHandle, Nothing, Nothing)
                        Buffer = Runtime.InteropServices.Marshal.AllocHGlobal(getsize + 10)
                        BASS_ChannelGetData(recHandle, Buffer, getsize)
                        ' The level DSP runs on the same buffer before encoding, so GetRMS
                        ' reflects what is written to the file.
                        GetLevelDSP(0, recHandle, Buffer, getsize, 0)
                        BASS_WMA_EncodeWrite(encHandle, Buffer, getsize)

                        Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
                    End If

                End If
            Catch eThAbo As System.Threading.ThreadAbortException
                'Handle the thread being aborted
                Dim SizeToDeliver As Integer
                ' On abort, whatever is still buffered is written to the encoder before the thread
                ' exits.
                SizeToDeliver = BASS_ChannelGetData(recHandle, Nothing, Nothing)
                If SizeToDeliver > 0 Then
                    Dim Buffer As IntPtr
                    Buffer = Runtime.InteropServices.Marshal.AllocHGlobal(SizeToDeliver + 10)
                    BASS_ChannelGetData(recHandle, Buffer, SizeToDeliver)

                    BASS_WMA_EncodeWrite(encHandle, Buffer, SizeToDeliver)

                    Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
                End If
                Exit Do
            End Try

        Loop
    End Sub

    Public Sub GetRMS(ByRef rmsLeft As Integer, ByRef rmsRight As Integer)
        ' rmsLeft and rmsRight are left unchanged when there is no recording handle.
        If recHandle <> 0 Then GetRMSLevel(recHandle, rmsLeft, rmsRight)
    End Sub

    Public Sub [Stop]()
        If initialized Then
            ' Order: stop the device, abort the thread and give it up to 1 s to flush, then free
            ' the device and close the encoder last so the flush lands before the file is closed.
            BASS_ChannelStop(recHandle)
        End If
        If isRecording Then
            wThread.Abort()
            wThread.Join(1000)
        End If
        If initialized Then
            BASS_RecordFree()
            BASS_WMA_EncodeClose(encHandle)
            initialized = False
        End If
    End Sub

End Class
