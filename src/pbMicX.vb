' Wraps the Windows multimedia mixer API as a component that finds the microphone source line of
' one mixer device and exposes its volume, mute and gain controls as properties and events.
' Assigning MixerSelect closes any open handle, opens the chosen device, reads its name, finds the
' microphone line under the speakers destination, and loads the controls through
' RefreshMicControls, which then runs again on each Timer1 tick. Control values pass through small
' GlobalAlloc buffers that GetMicControlValue and SetMicControlValue fill or read around
' mixerGetControlDetails and mixerSetControlDetails. The open, lookup, read and write steps each
' overwrite m_MixerState with their result. Writes through MicGain, MicMute and MicVolume are
' ignored until UnlockChanges clears LockChanges.
Imports System.Runtime.InteropServices

''' <summary>
''' Holds at most one open mixer handle, in m_hMixer; every property getter returns an m_ field kept
''' current by RefreshMicControls rather than querying the device.
''' </summary>
<ToolboxBitmap(GetType(pbMicX), "pbMicX.ToolboxBitmap")> Friend Class pbMicX

#Region "Enumerations"
    ''' <summary>
    ''' Values pass unchanged as the device index to mixerOpen and mixerGetDevCaps, so Mixer_2 opens
    ''' device index 2.
    ''' </summary>
    Public Enum pb_MIXER_SELECT

      Mixer_0 = 0
      Mixer_1 = 1
      Mixer_2 = 2
      Mixer_3 = 3
      Mixer_4 = 4

    End Enum

    ''' <summary>
    ''' Off and On are the 0 and 1 a boolean control reports. No_Gain is set when the line
    ''' has none of the control types RefreshMicControls tries.
    ''' </summary>
    Public Enum pb_GAIN_STATE

        Off = &H0
        [On] = &H1
        No_Gain = &H63

    End Enum

    ''' <summary>
    ''' Off and On are the 0 and 1 a boolean mute control reports; RefreshMicControls sets No_Mute
    ''' when the line has no mute control.
    ''' </summary>
    Public Enum pb_MUTE_STATE

        Off = &H0
        [On] = &H1
        No_Mute = &H63

    End Enum

    ''' <summary>
    ''' Query modes for mixerGetLineControls; only ONEBYTYPE is passed, by GetMicLineControl, to
    ''' fetch one control by its type code.
    ''' </summary>
    Private Enum MGLC

      MIXER_GETLINECONTROLSF_ALL = 0

      MIXER_GETLINECONTROLSF_ONEBYID = 1

      MIXER_GETLINECONTROLSF_ONEBYTYPE = 2

    End Enum


    ''' <summary>
    ''' Mirrors rec_MIXER_RETURN_STATE value for value, so the CType casts between the two keep the
    ''' meaning of a result code; 0 is success and any other value is an API error.
    ''' </summary>
    Public Enum pb_MIXER_RETURN_STATE

      Ready = 0
      UnspecifiedDeviceError = 1
      BadDeviceID = 2
      DriverFailedEnable = 3
      DeviceAlreadyAllocated = 4
      DeviceHandleInvalid = 5
      DeviceDriverNotPresent = 6
      MemoryAllocationError = 7
      FunctionNotSupported = 8
      ErrorValueOutOfRange = 9
      InvalidFlag = 10
      InvalidParameter = 11
      HandleIsBusy = 12
      InvalidLine = 1024
      InvalidControl = 1025
      InvalidValue = 1026

    End Enum

    ''' <summary>
    ''' Receives the raw results of mixerGetLineInfo inside GetMicLine before they are cast to
    ''' pb_MIXER_RETURN_STATE.
    ''' </summary>
    Public Enum rec_MIXER_RETURN_STATE

      Ready = 0
      UnspecifiedDeviceError = 1
      BadDeviceID = 2
      DriverFailedEnable = 3
      DeviceAlreadyAllocated = 4
      DeviceHandleInvalid = 5
      DeviceDriverNotPresent = 6
      MemoryAllocationError = 7
      FunctionNotSupported = 8
      ErrorValueOutOfRange = 9
      InvalidFlag = 10
      InvalidParameter = 11
      HandleIsBusy = 12
      InvalidLine = 1024
      InvalidControl = 1025
      InvalidValue = 1026

    End Enum
#End Region

#Region "Declarations"

    ' API Function Declarations
    ' =========================



    Private Const MAXPNAMELEN As Short = 32
    ''' <summary>
    ''' Fixed char counts of the short and long name arrays; the ByValArray SizeConst attributes use
    ''' them so Marshal.SizeOf matches the native layout.
    ''' </summary>
    Private Const MIXER_SHORT_NAME_CHARS As Short = 16
    Private Const MIXER_LONG_NAME_CHARS As Short = 64

    Private Const MIXERLINE_COMPONENTTYPE_DST_FIRST As Integer = &H0
    ''' <summary>
    ''' Worked: DST_SPEAKERS = 0 + 4 = 4, and SRC_MICROPHONE below = &amp;H1000 + 3 = &amp;H1003;
    ''' GetMicLine looks up the speakers destination with the first and matches each source line
    ''' against the second.
    ''' </summary>
    Private Const MIXERLINE_COMPONENTTYPE_DST_SPEAKERS As Integer = (MIXERLINE_COMPONENTTYPE_DST_FIRST + 4)
    Private Const MIXERLINE_COMPONENTTYPE_SRC_FIRST As Integer = &H1000
    Private Const MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE As Integer = (MIXERLINE_COMPONENTTYPE_SRC_FIRST + 3)

    ''' <summary>
    ''' Flags for mixerGetLineInfo: COMPONENTTYPE finds a line by dwComponentType, SOURCE finds one
    ''' by dwDestination plus a dwSource index.
    ''' </summary>
    Private Const MIXER_GETLINEINFOF_COMPONENTTYPE As Integer = &H3
    Private Const MIXER_GETLINEINFOF_SOURCE As Integer = &H1

    Private Const MIXER_GETCONTROLDETAILSF_VALUE As Integer = &H0

    Private Const MIXER_SETCONTROLDETAILSF_VALUE As Integer = &H0

    Private Const MIXERCONTROL_CT_CLASS_CUSTOM As Integer = &H0
    Private Const MIXERCONTROL_CT_UNITS_CUSTOM As Integer = &H0
    Private Const MIXERCONTROL_CONTROLTYPE_CUSTOM As Integer = (MIXERCONTROL_CT_CLASS_CUSTOM Or MIXERCONTROL_CT_UNITS_CUSTOM)

    Private Const MIXERCONTROL_CT_CLASS_SWITCH As Integer = &H20000000

    Private Const MIXERCONTROL_CT_SC_SWITCH_BOOLEAN As Integer = &H0
    Private Const MIXERCONTROL_CT_UNITS_BOOLEAN As Integer = &H10000
    ''' <summary>
    ''' Worked: &amp;H20000000 Or &amp;H0 Or &amp;H10000 = &amp;H20010000; ONOFF, MUTE and LOUDNESS
    ''' below add 1, 2 and 4, giving &amp;H20010001, &amp;H20010002 and &amp;H20010004.
    ''' </summary>
    Private Const MIXERCONTROL_CONTROLTYPE_BOOLEAN As Integer = (MIXERCONTROL_CT_CLASS_SWITCH Or MIXERCONTROL_CT_SC_SWITCH_BOOLEAN Or MIXERCONTROL_CT_UNITS_BOOLEAN)

    Private Const MIXERCONTROL_CONTROLTYPE_ONOFF As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 1)
    Private Const MIXERCONTROL_CONTROLTYPE_MUTE As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 2)
    Private Const MIXERCONTROL_CONTROLTYPE_MONO As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 3)
    Private Const MIXERCONTROL_CONTROLTYPE_LOUDNESS As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 4)
    Private Const MIXERCONTROL_CONTROLTYPE_STEREOENH As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 5)

    Private Const MIXERCONTROL_CT_SC_SWITCH_BUTTON As Integer = &H1000000
    ''' <summary>
    ''' Worked: &amp;H20000000 Or &amp;H1000000 Or &amp;H10000 = &amp;H21010000.
    ''' </summary>
    Private Const MIXERCONTROL_CONTROLTYPE_BUTTON As Integer = (MIXERCONTROL_CT_CLASS_SWITCH Or MIXERCONTROL_CT_SC_SWITCH_BUTTON Or MIXERCONTROL_CT_UNITS_BOOLEAN)

    Private Const MIXERCONTROL_CT_CLASS_SLIDER As Integer = &H40000000
    Private Const MIXERCONTROL_CT_UNITS_SIGNED As Integer = &H20000
    Private Const MIXERCONTROL_CONTROLTYPE_SLIDER As Integer = (MIXERCONTROL_CT_CLASS_SLIDER Or MIXERCONTROL_CT_UNITS_SIGNED)

    Private Const MIXERCONTROL_CT_CLASS_FADER As Integer = &H50000000
    Private Const MIXERCONTROL_CT_UNITS_UNSIGNED As Integer = &H30000
    Private Const MIXERCONTROL_CONTROLTYPE_FADER As Integer = (MIXERCONTROL_CT_CLASS_FADER Or MIXERCONTROL_CT_UNITS_UNSIGNED)
    ''' <summary>
    ''' Worked: FADER = &amp;H50000000 Or &amp;H30000 = &amp;H50030000, so VOLUME = &amp;H50030001,
    ''' the type RefreshMicControls asks for when it looks up the volume control.
    ''' </summary>
    Private Const MIXERCONTROL_CONTROLTYPE_VOLUME As Integer = (MIXERCONTROL_CONTROLTYPE_FADER + 1)

#Region "Type Declarations"

    ''' <summary>
    ''' Receives device capabilities from mixerGetDevCaps; of these fields only szPname is read, to
    ''' fill MixerName.
    ''' </summary>
    Private Structure MIXERCAPS

        Dim wMid As Short

        Dim wPid As Short

        Dim vDriverVersion As Integer

        <VBFixedString(MAXPNAMELEN), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAXPNAMELEN)> Dim szPname() As Char

        Dim fdwSupport As Integer

        Dim cDestinations As Integer

    End Structure

    ''' <summary>
    ''' Describes one line control as returned by mixerGetLineControls; dwControlID is the key later
    ''' placed in MIXERCONTROLDETAILS to read or set its value, and szName and szShortName feed the
    ''' label properties.
    ''' </summary>
    Private Structure MIXERCONTROL

        Dim cbStruct As Integer

        Dim dwControlID As Integer

        Dim dwControlType As Integer

        Dim fdwControl As Integer

        Dim cMultipleItems As Integer

        <VBFixedString(MIXER_SHORT_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_SHORT_NAME_CHARS)> Dim szShortName() As Char

        <VBFixedString(MIXER_LONG_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_LONG_NAME_CHARS)> Dim szName() As Char

        Dim lMinimum As Integer

        Dim lMaximum As Integer

        <VBFixedArray(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Dim reserved() As Integer
        Public Sub Initialize()
            ReDim reserved(9)
        End Sub
    End Structure


    ''' <summary>
    ''' Same single-Integer layout as MIXERCONTROLDETAILS_UNSIGNED, which is why the value helpers
    ''' read and write boolean controls through the unsigned structure.
    ''' </summary>
    Private Structure MIXERCONTROLDETAILS_BOOLEAN

        Dim fValue As Integer

    End Structure

    Private Structure MIXERCONTROLDETAILS_UNSIGNED

        Dim dwValue As Integer

    End Structure

    ''' <summary>
    ''' paDetails carries the address returned by GlobalLock and cbDetails the size of one detail
    ''' item; the value helpers fix cChannels at 1 and item at 0.
    ''' </summary>
    Private Structure MIXERCONTROLDETAILS

        Dim cbStruct As Integer

        Dim dwControlID As Integer

        Dim cChannels As Integer

        Dim item As Integer

        Dim cbDetails As Integer

        Dim paDetails As Integer

    End Structure

    ''' <summary>
    ''' cbStruct must be set before every mixerGetLineInfo call; the caller fills dwComponentType or
    ''' dwDestination and dwSource as input, and the call fills the rest, including the dwLineID and
    ''' cControls used later.
    ''' </summary>
    Private Structure MIXERLINE

        Dim cbStruct As Integer

        Dim dwDestination As Integer

        Dim dwSource As Integer

        Dim dwLineID As Integer

        Dim fdwLine As Integer

        Dim dwUser As Integer

        Dim dwComponentType As Integer

        Dim cChannels As Integer

        Dim cConnections As Integer

        Dim cControls As Integer


        <VBFixedString(MIXER_SHORT_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_SHORT_NAME_CHARS)> Dim szShortName() As Char

        <VBFixedString(MIXER_LONG_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_LONG_NAME_CHARS)> Dim szName() As Char

        Dim dwType As Integer

        Dim dwDeviceID As Integer


        Dim wMid As Short

        Dim wPid As Short

        Dim vDriverVersion As Integer


        <VBFixedString(MAXPNAMELEN), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAXPNAMELEN)> Dim szPname() As Char

    End Structure

    ''' <summary>
    ''' Request block for mixerGetLineControls: dwControl carries the control type for a ONEBYTYPE
    ''' query, and pamxctrl the address of a cbmxctrl-byte buffer that receives the MIXERCONTROL.
    ''' </summary>
    Private Structure MIXERLINECONTROLS

        Dim cbStruct As Integer

        Dim dwLineID As Integer

        Dim dwControl As Integer

        Dim cControls As Integer

        Dim cbmxctrl As Integer

        Dim pamxctrl As Integer

    End Structure

#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' These parameterless events come from the property setters and Timer1_Tick; MixerSelectChange
    ''' fires after every MixerSelect assignment, whether or not the open succeeded.
    ''' </summary>
    Event MicGainChange()
    Event MicVolumeChange()
    Event MicMuteChange()
    Event MixerSelectChange()

    ''' <summary>
    ''' These typed events come only from RefreshMicControls, when a refreshed value differs from
    ''' the one held before the refresh.
    ''' </summary>
    Event GainChange(ByVal Sender As Object, ByVal e As GainChangeEventArgs)
    Event VolumeChange(ByVal Sender As Object, ByVal e As VolumeChangeEventArgs)
    Event MuteChange(ByVal Sender As Object, ByVal e As MuteChangeEventArgs)

#Region "Custom Internal Event Args"

    <ProgId("VolumeChangeEventArgs_NET.VolumeChangeEventArgs")> Public NotInheritable Class VolumeChangeEventArgs
        Inherits System.EventArgs

        Public lVol As Integer

        ''' <summary>
        ''' Only the value at construction is copied into lVol; the ByRef parameter is never written
        ''' back.
        ''' </summary>
        Public Sub New(ByRef lVol As Integer)
            MyBase.New()
            Me.lVol = lVol
        End Sub
    End Class

    <ProgId("MuteChangeEventArgs_NET.MuteChangeEventArgs")> Public NotInheritable Class MuteChangeEventArgs
        Inherits System.EventArgs

        Public lMute As Integer

        ''' <summary>
        ''' lMute carries the pb_MUTE_STATE as an Integer, so a line without a mute control reports
        ''' No_Mute's value.
        ''' </summary>
        Public Sub New(ByRef lMute As Integer)
            MyBase.New()
            Me.lMute = lMute
        End Sub
    End Class

    <ProgId("GainChangeEventArgs_NET.GainChangeEventArgs")> Public NotInheritable Class GainChangeEventArgs
        Inherits System.EventArgs

        Public lGain As Integer

        ''' <summary>
        ''' lGain carries the pb_GAIN_STATE as an Integer, including No_Gain when none of the tried
        ''' gain types exists.
        ''' </summary>
        Public Sub New(ByRef lGain As Integer)
            MyBase.New()
            Me.lGain = lGain
        End Sub
    End Class

#End Region

#End Region

    ''' <summary>
    ''' UserControl_Initialize runs after InitializeComponent, and through MixerSelect it opens a
    ''' mixer and enables or disables Timer1.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        UserControl_Initialize()

    End Sub

    ''' <summary>
    ''' Starts True, so the setters of MicGain, MicMute and MicVolume exit without touching the
    ''' field or the device until UnlockChanges is called.
    ''' </summary>
    Private LockChanges As Boolean = True

    ''' <summary>
    ''' Control descriptions filled by GetMicLineControl during RefreshMicControls; the setters
    ''' reuse their dwControlID to write values.
    ''' </summary>
    Private m_mxc_gain As MIXERCONTROL = New MIXERCONTROL

    Private m_mxc_mute As MIXERCONTROL = New MIXERCONTROL

    Private m_mxc_volume As MIXERCONTROL = New MIXERCONTROL

    ''' <summary>
    ''' The microphone source line GetMicLine found; its dwLineID keys every control lookup in
    ''' RefreshMicControls.
    ''' </summary>
    Private m_mxl As MIXERLINE

    Private m_mc As MIXERCAPS


    Private Const m_def_MicGain As Boolean = False

    Private Const m_def_MicMute As Boolean = False

    Private Const m_def_MixerSelect As Short = 0

    Private Const m_def_MixerState As Short = 0

    ''' <summary>
    ''' Handle from mixerOpen; 0 means no mixer is open, which MixerSelect and UserControl_Terminate
    ''' test before closing.
    ''' </summary>
    Private m_hMixer As Integer

    Private m_MicCtrlCount As Integer

    ''' <summary>
    ''' Holds the gain control's raw value cast to the enum, so Off or On for a boolean control, or
    ''' No_Gain when none was found.
    ''' </summary>
    Private m_MicGain As pb_GAIN_STATE

    Private m_MicGainLabel As String

    Private m_MicGainLabelShort As String

    Private m_MicLabel As String

    Private m_MicLabelShort As String

    Private m_MicMute As pb_MUTE_STATE

    Private m_MicMuteLabel As String

    Private m_MicMuteLabelShort As String

    ''' <summary>
    ''' Raw value last read from the volume control, unscaled.
    ''' </summary>
    Private m_MicVolume As Integer

    Private m_MixerName As String

    Private m_MixerSelect As pb_MIXER_SELECT

    ''' <summary>
    ''' Result of the most recent API call made by any helper, not only of the last MixerSelect.
    ''' </summary>
    Private m_MixerState As pb_MIXER_RETURN_STATE


#Region "Properties"

    ''' <summary>
    ''' Read-only in effect: the Set block is empty, so assignments are discarded; the same holds
    ''' for each property below whose Set block is empty.
    ''' </summary>
    Public Property hMixer() As Integer

        Get
            hMixer = m_hMixer

        End Get


        Set(ByVal Value As Integer)

        End Set

    End Property

    Public Property MicCtrlCount() As Integer

        Get
            MicCtrlCount = m_MicCtrlCount

        End Get

        Set(ByVal Value As Integer)

        End Set

    End Property

    Public Property MicGain() As pb_GAIN_STATE


        Get
            MicGain = m_MicGain

        End Get


        Set(ByVal Value As pb_GAIN_STATE)

            ' While LockChanges is True the assignment is dropped entirely, so neither the field
            ' nor the device changes.
            If LockChanges Then Exit Property
            'if LockChanges =false then set the value on the card with the value passed in.

            On Error Resume Next

            ' The field is updated before the device write and keeps the new value even if the
            ' write fails; the outcome lands only in m_MixerState.
            m_MicGain = Value

            ' The enum converts to its Integer value, so On writes 1 and Off writes 0 to the gain
            ' control found by the last refresh.
            SetMicControlValue(m_MicGain, m_mxc_gain)

            ' Raised on every unlocked assignment, whether or not the value differed.
            RaiseEvent MicGainChange()


        End Set

    End Property

    Public Property MicGainLabel() As String

        Get
            MicGainLabel = m_MicGainLabel

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicGainLabelShort() As String

        Get
            MicGainLabelShort = m_MicGainLabelShort

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicLabel() As String

        Get
            MicLabel = m_MicLabel

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicLabelShort() As String

        Get
            MicLabelShort = m_MicLabelShort

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicMute() As pb_MUTE_STATE


        Get
            MicMute = m_MicMute

        End Get


        Set(ByVal Value As pb_MUTE_STATE)

            If LockChanges Then Exit Property
            'if LockChanges =false then set the value on the card with the value passed in.

            On Error Resume Next

            m_MicMute = Value

            ' Same path as MicGain: On writes 1 and Off writes 0 to the mute control found by the
            ' last refresh.
            SetMicControlValue(m_MicMute, m_mxc_mute)

            RaiseEvent MicMuteChange()



        End Set

    End Property

    Public Property MicMuteLabel() As String

        Get
            MicMuteLabel = m_MicMuteLabel

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicMuteLabelShort() As String


        Get
            MicMuteLabelShort = m_MicMuteLabelShort

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MicVolume() As Integer

        Get
            MicVolume = m_MicVolume

        End Get

        Set(ByVal Value As Integer)

            If LockChanges Then Exit Property
            'if LockChanges =false then set the value on the card with the value passed in.

            On Error Resume Next

            ' The value goes to the device unchanged; this class does not clamp it to
            ' m_mxc_volume's lMinimum..lMaximum.
            m_MicVolume = Value

            SetMicControlValue(m_MicVolume, m_mxc_volume)

            RaiseEvent MicVolumeChange()
        End Set

    End Property

    Public Property MixerName() As String

        Get
            MixerName = m_MixerName

        End Get

        Set(ByVal Value As String)

        End Set

    End Property

    Public Property MixerSelect() As pb_MIXER_SELECT

        Get
            MixerSelect = m_MixerSelect

        End Get


        Set(ByVal Value As pb_MIXER_SELECT)

            ' The field takes the new index before the open, so it reflects the request even when
            ' mixerOpen fails.
            m_MixerSelect = Value


            ' Closing first keeps a single handle open; reselecting the same index still closes
            ' and reopens the device.
            If Not (m_hMixer = 0) Then
                mixerClose(m_hMixer)
                m_hMixer = 0
            End If

            'get a handle on our mixer.
            m_MixerState = mixerOpen(m_hMixer, m_MixerSelect, 0&, 0&, 0&)


            ' Both a Ready result and a nonzero handle are needed before the device is queried
            ' further.
            If (m_MixerState = pb_MIXER_RETURN_STATE.Ready) And m_hMixer <> 0 Then

                'get the mixer name from our handle.
                mixerGetDevCaps(m_MixerSelect, m_mc, Marshal.SizeOf(m_mc))
                ' Cuts the fixed-length name at its first null: for chars "ABC" followed by nulls,
                ' InStr returns 4 and Left keeps 3 characters. The caps are queried by device
                ' index m_MixerSelect.
                m_MixerName = Strings.Left(New String(m_mc.szPname), InStr(1, New String(m_mc.szPname), vbNullChar) - 1)

                ' On success m_mxl holds the microphone line; otherwise m_MixerState becomes the
                ' lookup error or InvalidLine.
                m_MixerState = GetMicLine(m_mxl)

                If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then

                    'broke down and actually looked at where this was being used...
                    m_MicCtrlCount = m_mxl.cControls
                    ' Loads all three controls and may raise the typed change events before
                    ' MixerSelectChange fires.
                    RefreshMicControls()

                    'Set the timer to time our refresh.
                    'The selection of the mixer should "start-up" the refresh
                    'timer.
                    Timer1.Enabled = True

                Else
                    ' No microphone line: the timer must not poll this mixer with an old line.
                    Timer1.Enabled = False
                End If

            Else

                'if there is no handle on the mixer, then if the timer is running it
                'will throw an error.  It is not cared to "test if timer is running"
                'just turn the timer off.
                On Error Resume Next
                Timer1.Enabled = False
            End If

            RaiseEvent MixerSelectChange()
        End Set

    End Property

    Public Property MixerState() As pb_MIXER_RETURN_STATE
        Get
            MixerState = m_MixerState

        End Get

        Set(ByVal Value As pb_MIXER_RETURN_STATE)

        End Set

    End Property
#End Region

#Region "UserControl  - Functions"

    ''' <summary>
    ''' Two-step search: first the speakers destination line by component type, then each of its
    ''' cConnections source lines by index until one has the microphone component type. Returns
    ''' Ready with dstMxl holding that line, InvalidLine when none matches or cConnections is 0, or
    ''' the speakers lookup error cast across the mirrored enums. On a miss dstMxl keeps the last
    ''' source line queried.
    ''' </summary>
    Private Function GetMicLine(ByRef dstMxl As MIXERLINE) As pb_MIXER_RETURN_STATE

        Dim ML As MIXERLINE

        Dim LoopCount As Integer
        Dim mmResult As rec_MIXER_RETURN_STATE

        ML.cbStruct = Marshal.SizeOf(ML)
        ML.dwComponentType = MIXERLINE_COMPONENTTYPE_DST_SPEAKERS
        mmResult = mixerGetLineInfo(m_hMixer, ML, MIXER_GETLINEINFOF_COMPONENTTYPE)
        If mmResult = rec_MIXER_RETURN_STATE.Ready Then
            ' Stays so when no source line is a microphone.
            GetMicLine = pb_MIXER_RETURN_STATE.InvalidLine
            For LoopCount = 0 To ML.cConnections - 1
                ' cbStruct and the destination and source inputs are reset on every pass because
                ' each call overwrites the whole structure.
                dstMxl.cbStruct = Marshal.SizeOf(m_mxl)
                dstMxl.dwDestination = ML.dwDestination
                dstMxl.dwSource = LoopCount
                mmResult = mixerGetLineInfo(m_hMixer, dstMxl, MIXER_GETLINEINFOF_SOURCE)


                If mmResult = rec_MIXER_RETURN_STATE.Ready Then
                    If dstMxl.dwComponentType = MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE Then

                        ' mmResult is Ready at this point, so the function returns Ready.
                        GetMicLine = CType(mmResult, pb_MIXER_RETURN_STATE)
                        Exit For
                    End If

                End If

            Next LoopCount
        Else
            Return CType(mmResult, pb_MIXER_RETURN_STATE)
        End If
    End Function

    ''' <summary>
    ''' Fetches one control of type ctlType on line lLineID into mxc through an unmanaged buffer; on
    ''' failure mxc keeps its previous contents and the error code is returned. The buffer is freed
    ''' on both paths.
    ''' </summary>
    Private Function GetMicLineControl(ByRef mxc As MIXERCONTROL, ByVal lLineID As Integer, ByVal ctlType As Integer) As pb_MIXER_RETURN_STATE

        Dim mmResult As pb_MIXER_RETURN_STATE
        Dim hGlobal As Integer

        Dim ptrGlobal As IntPtr

        '' Set up the MIXERLINECONTROLS structure
        Dim mxlc As MIXERLINECONTROLS

        mxlc.cbStruct = Marshal.SizeOf(mxlc)
        mxlc.dwLineID = lLineID
        mxlc.dwControl = ctlType
        ' A ONEBYTYPE request asks for exactly one control.
        mxlc.cControls = 1


        ' cbmxctrl and the buffer size both equal one MIXERCONTROL, matching the single control
        ' requested through cControls.
        mxlc.cbmxctrl = Marshal.SizeOf(mxc)

        ' Allocate a buffer for the control
        hGlobal = GlobalAlloc(64, Marshal.SizeOf(mxc))
        mxlc.pamxctrl = GlobalLock(hGlobal)

        ' Get the control.

        mmResult = mixerGetLineControls(m_hMixer, mxlc, MGLC.MIXER_GETLINECONTROLSF_ONEBYTYPE)

        ' If successful, extract the information
        If mmResult = pb_MIXER_RETURN_STATE.Ready Then
            ptrGlobal = New IntPtr(mxlc.pamxctrl)
            ' Copies the unmanaged MIXERCONTROL into a managed structure before the buffer is
            ' freed below.
            mxc = CType(Marshal.PtrToStructure(ptrGlobal, GetType(MIXERCONTROL)), MIXERCONTROL)
            ptrGlobal = System.IntPtr.Zero
        End If

        ' Free the allocated buffer
        GlobalFree(hGlobal)
        GetMicLineControl = mmResult
    End Function

    ''' <summary>
    ''' Reads item 0 of one channel of control mxc into a one-Integer buffer and returns its
    ''' absolute value. It records the API result in m_MixerState but reads the buffer whatever that
    ''' result is. A boolean control's fValue comes back through dwValue because the two layouts
    ''' match.
    ''' </summary>
    Private Function GetMicControlValue(ByRef mxc As MIXERCONTROL) As Integer

        Dim hGlobal As Integer
        Dim ptrGlobal As IntPtr
        Dim ted As MIXERCONTROLDETAILS_UNSIGNED

        ' Set up the MIXERCONTROLDETAILS-structure to get the info

        Dim mxd As MIXERCONTROLDETAILS

        mxd.item = 0
        mxd.dwControlID = mxc.dwControlID
        mxd.cbStruct = Marshal.SizeOf(mxd)
        mxd.cbDetails = Marshal.SizeOf(ted)

        ' Allocate a buffer for the control value buffer
        hGlobal = GlobalAlloc(64, Marshal.SizeOf(ted))
        mxd.paDetails = GlobalLock(hGlobal)

        ' Need to set the number of channels here, otherwise GetVolume returns 0.
        mxd.cChannels = 1

        ' Get the control value
        m_MixerState = mixerGetControlDetails(m_hMixer, mxd, MIXER_GETCONTROLDETAILSF_VALUE)
        ptrGlobal = New IntPtr(mxd.paDetails)
        ted = CType(Marshal.PtrToStructure(ptrGlobal, GetType(MIXERCONTROLDETAILS_UNSIGNED)), MIXERCONTROLDETAILS_UNSIGNED)
        ptrGlobal = System.IntPtr.Zero
        ' Free the allocated buffer
        GlobalFree(hGlobal)

        ' Abs makes a negative Integer read non-negative: a raw -5 returns 5.
        Return System.Math.Abs(ted.dwValue)

    End Function

    ''' <summary>
    ''' Writes lValue to item 0 of one channel of control mxc through a one-Integer buffer. Returns
    ''' True only when mixerSetControlDetails reports Ready; otherwise it falls through and the
    ''' Boolean default False comes back. The property setters ignore the result, leaving the
    ''' outcome readable through MixerState.
    ''' </summary>
    Private Function SetMicControlValue(ByVal lValue As Integer, ByRef mxc As MIXERCONTROL) As Boolean

        ' Set up the MIXERCONTROLDETAILS-structure to set the value
        Dim hGlobal As Integer
        Dim mxd As MIXERCONTROLDETAILS

        Dim ptrGlobal As IntPtr
        mxd.item = 0
        mxd.dwControlID = mxc.dwControlID


        mxd.cbStruct = Marshal.SizeOf(mxd)

        Dim ted As MIXERCONTROLDETAILS_UNSIGNED

        mxd.cbDetails = Marshal.SizeOf(ted)


        '' Allocate a buffer for the control value buffer
        hGlobal = GlobalAlloc(64, Marshal.SizeOf(ted))
        mxd.paDetails = GlobalLock(hGlobal)
        mxd.cChannels = 1
        '' Need to set the number of channels here, otherwise GetVolume returns 0.
        ted.dwValue = lValue
        ptrGlobal = New IntPtr(mxd.paDetails)
        ' Copies the value into the locked buffer that paDetails points to, before the set call
        ' reads it.
        Marshal.StructureToPtr(ted, ptrGlobal, True)
        m_MixerState = mixerSetControlDetails(m_hMixer, mxd, MIXER_SETCONTROLDETAILSF_VALUE)


        ' Free the allocated buffer
        GlobalFree(hGlobal)

        ' MixerState returns m_MixerState, just written by the set call.
        If MixerState = pb_MIXER_RETURN_STATE.Ready Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Maps a control type code to the name of its constant, e.g. &amp;H50030001 gives
    ''' "MIXERCONTROL_CONTROLTYPE_VOLUME"; any code not listed gives "UNKNOWN".
    ''' </summary>
    Private Function GetControlType(ByRef lType As Integer) As String

        Select Case lType

            Case MIXERCONTROL_CONTROLTYPE_CUSTOM
                GetControlType = "MIXERCONTROL_CONTROLTYPE_CUSTOM"

            Case MIXERCONTROL_CONTROLTYPE_BOOLEAN
                GetControlType = "MIXERCONTROL_CONTROLTYPE_BOOLEAN"

            Case MIXERCONTROL_CONTROLTYPE_ONOFF
                GetControlType = "MIXERCONTROL_CONTROLTYPE_ONOFF"

            Case MIXERCONTROL_CONTROLTYPE_MUTE
                GetControlType = "MIXERCONTROL_CONTROLTYPE_MUTE"

            Case MIXERCONTROL_CONTROLTYPE_MONO
                GetControlType = "MIXERCONTROL_CONTROLTYPE_MONO"

            Case MIXERCONTROL_CONTROLTYPE_LOUDNESS
                GetControlType = "MIXERCONTROL_CONTROLTYPE_LOUDNESS"

            Case MIXERCONTROL_CONTROLTYPE_STEREOENH
                GetControlType = "MIXERCONTROL_CONTROLTYPE_STEREOENH"

            Case MIXERCONTROL_CONTROLTYPE_BUTTON
                GetControlType = "MIXERCONTROL_CONTROLTYPE_BUTTON"

            Case MIXERCONTROL_CONTROLTYPE_SLIDER
                GetControlType = "MIXERCONTROL_CONTROLTYPE_SLIDER"

            Case MIXERCONTROL_CONTROLTYPE_FADER
                GetControlType = "MIXERCONTROL_CONTROLTYPE_FADER"

            Case MIXERCONTROL_CONTROLTYPE_VOLUME
                GetControlType = "MIXERCONTROL_CONTROLTYPE_VOLUME"

            Case Else
                GetControlType = "UNKNOWN"
        End Select
    End Function

    ''' <summary>
    ''' Re-reads volume, mute and gain from the line in m_mxl, updating the m_ fields and labels,
    ''' then raises a typed event for each value that changed since entry. A missing volume control
    ''' leaves m_MicVolume and its labels as they were; a missing mute control sets No_Mute.
    ''' m_MixerState ends holding the result of the last gain lookup or read.
    ''' </summary>
    Private Sub RefreshMicControls()

        Dim LoopCount As Integer
        Dim lastVol As Integer

        Dim lastMute As Integer
        Dim lastGain As Integer

        ' for now we only know this control:
        '-----------------------------------

        Dim GainControlTypes As Object = New Object() {MIXERCONTROL_CONTROLTYPE_LOUDNESS, MIXERCONTROL_CONTROLTYPE_ONOFF, MIXERCONTROL_CONTROLTYPE_BOOLEAN, MIXERCONTROL_CONTROLTYPE_BUTTON}

        ' Snapshots for the change tests at the end; the enums are held as Integers.
        lastMute = m_MicMute
        lastVol = m_MicVolume
        lastGain = m_MicGain

        m_MixerState = GetMicLineControl(m_mxc_volume, m_mxl.dwLineID, MIXERCONTROL_CONTROLTYPE_VOLUME)

        If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then

            m_MicVolume = GetMicControlValue(m_mxc_volume)
            m_MicLabel = TrimNulls(m_mxc_volume.szName)
            ' Short labels keep the whole 16-char array, nulls included, unlike the long labels
            ' trimmed by TrimNulls.
            m_MicLabelShort = New String(m_mxc_volume.szShortName)
        End If


        m_MixerState = GetMicLineControl(m_mxc_mute, m_mxl.dwLineID, MIXERCONTROL_CONTROLTYPE_MUTE)

        If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then

            ' The raw value becomes the enum directly, so 1 reads as On and 0 as Off.
            m_MicMute = CType(GetMicControlValue(m_mxc_mute), pb_MUTE_STATE)
            m_MicMuteLabel = TrimNulls(m_mxc_mute.szName)
            m_MicMuteLabelShort = New String(m_mxc_mute.szShortName)

        Else
            m_MicMute = pb_MUTE_STATE.No_Mute
        End If

        ' Types are tried in array order and the first one the line has becomes the gain control.
        ' Worked: a line with both a BOOLEAN (&H20010000) and a BUTTON (&H21010000) control uses
        ' the BOOLEAN one, since it comes first.
        For LoopCount = 0 To UBound(GainControlTypes)
            m_MixerState = GetMicLineControl(m_mxc_gain, m_mxl.dwLineID, GainControlTypes(LoopCount))

            If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then

                m_MicGain = CType(GetMicControlValue(m_mxc_gain), pb_GAIN_STATE)
                m_MicGainLabel = TrimNulls(m_mxc_gain.szName)
                m_MicGainLabelShort = New String(m_mxc_gain.szShortName)

                Exit For

            Else
                ' Set on each failed attempt, then overwritten if a later type is found, so
                ' No_Gain stays only when all four lookups fail.
                m_MicGain = pb_GAIN_STATE.No_Gain


            End If

        Next LoopCount

        'this is the logic for the events to detect a change in state
        If lastMute <> m_MicMute Then RaiseEvent MuteChange(Me, New MuteChangeEventArgs(m_MicMute))
        If lastGain <> m_MicGain Then RaiseEvent GainChange(Me, New GainChangeEventArgs(m_MicGain))
        If lastVol <> m_MicVolume Then RaiseEvent VolumeChange(Me, New VolumeChangeEventArgs(m_MicVolume))

    End Sub

#Region "Support Routines (non formal control functions)"


    ''' <summary>
    ''' Returns the text before the first null character: for "AB" followed by nulls, InStr returns
    ''' 3 and Left keeps 2 characters. Callers pass the Char name arrays, which VB converts to
    ''' String.
    ''' </summary>
    Public Function TrimNulls(ByRef sString As String) As String

        TrimNulls = Strings.Left(sString, InStr(1, sString, vbNullChar) - 1)

    End Function

#End Region

#End Region


#Region "Events Procedures"


    ''' <summary>
    ''' Polls the device on each tick, so changes on the device surface as events without any
    ''' property being set.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        Dim lastMute As Integer


        Dim lastVol As Integer

        ' Snapshots are taken here because RefreshMicControls overwrites these fields.
        lastMute = m_MicMute
        lastVol = m_MicVolume

        ' RefreshMicControls already raises MuteChange and VolumeChange; the parameterless events
        ' below fire for the same changes, so handlers on both kinds are each called. A gain
        ' change raises only GainChange here.
        RefreshMicControls()

        If lastMute <> m_MicMute Then
            RaiseEvent MicMuteChange()
        End If


        If lastVol <> m_MicVolume Then
            RaiseEvent MicVolumeChange()
        End If

    End Sub
#Region "Constructor / Destructor"
    ''' <summary>
    ''' Runs from New: it opens mixer 0 and reads the card. Initialize sizes each reserved array to
    ''' the ten elements its SizeConst expects.
    ''' </summary>
    Private Sub UserControl_Initialize()
        m_mxc_gain.Initialize()
        m_mxc_mute.Initialize()
        m_mxc_volume.Initialize()
        ' When a microphone line is found, the MixerSelect setter already runs RefreshMicControls
        ' and enables Timer1; the call below then refreshes a second time with whatever m_mxl
        ' holds.
        MixerSelect = pb_MIXER_SELECT.Mixer_0
        RefreshMicControls()
    End Sub
#End Region
    ''' <summary>
    ''' No layout work happens on resize; the handler body is empty.
    ''' </summary>
    Private Sub pbMicX_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

    End Sub
    ''' <summary>
    ''' Called from Dispose. The mixer is closed before the timer is stopped.
    ''' </summary>
    Private Sub UserControl_Terminate()


        ' Zeroing the handle after closing makes a repeated call skip mixerClose.
        If Not (m_hMixer = 0) Then
            mixerClose(m_hMixer)
            m_hMixer = 0
        End If

        Timer1.Enabled = False
    End Sub
#End Region

    ''' <summary>
    ''' After this call the MicGain, MicMute and MicVolume setters write their values to the device
    ''' and raise their parameterless events.
    ''' </summary>
    Public Sub UnlockChanges()
        'This prevents calls to the setting functions within the class
        'from "overwriting" the values at class initialization - an overwrite
        'would be desired as that value read from the device is the value
        'the class should take on.

        LockChanges = False
    End Sub

End Class
