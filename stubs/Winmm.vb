' Stand-in for the sound card mixer calls of winmm.dll and the Global* memory calls of kernel32,
' which pbMicX uses. They answer as a machine without a mixer: mixerOpen leaves the handle 0 and
' every mixer call returns MMSYSERR_NODRIVER.
Friend Module Winmm
    Private Const MMSYSERR_NODRIVER As Integer = 6

    Public Function mixerOpen(ByRef phmx As Integer, ByVal uMxId As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Integer
        phmx = 0
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerClose(ByVal hmx As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerGetDevCaps(ByVal uMxId As Integer, ByRef pmxcaps As Object, ByVal cbmxcaps As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerGetControlDetails(ByVal hmxobj As Integer, ByRef pMxcd As Object, ByVal fdwDetails As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerSetControlDetails(ByVal hmxobj As Integer, ByRef pMxcd As Object, ByVal fdwDetails As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerGetLineControls(ByVal hmxobj As Integer, ByRef pmxlc As Object, ByVal fdwControls As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerGetLineInfo(ByVal hmxobj As Integer, ByRef pmxl As Object, ByVal fdwInfo As Integer) As Integer
        Return MMSYSERR_NODRIVER
    End Function

    Public Function GlobalAlloc(ByVal wFlags As Integer, ByVal dwBytes As Integer) As Integer
        Return 0
    End Function

    Public Function GlobalLock(ByVal hMem As Integer) As Integer
        Return 0
    End Function

    Public Function GlobalFree(ByVal hMem As Integer) As Integer
        Return 0
    End Function
End Module
