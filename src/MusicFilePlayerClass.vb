''' <summary>
''' The music file as a decoding stream (BassMixHandle) that a player adds to its mixer. An empty or
''' missing file gives handle 0.
''' </summary>
Public Class MusicFilePlayerClass
    Public ReadOnly FileName As String
    Public ReadOnly BassMixHandle As Integer
    Public wClock As PlayerClockClass

    Public Sub New(ByVal wFileName As String)
        FileName = wFileName
        BassMixHandle = BASS_StreamCreateFileEX(0, wFileName, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)
    End Sub

    Public Property Level() As Integer
        Get
            Dim Volume As Single
            BASS_ChannelGetAttribute(BassMixHandle, BASS_ATTRIB_VOL, Volume)
            Return CInt(Volume * 100)
        End Get
        Set(ByVal value As Integer)
            BASS_ChannelSetAttribute(BassMixHandle, BASS_ATTRIB_VOL, CSng(value / 100))
        End Set
    End Property

    ''' <summary>The stream waits in its mixer until Play.</summary>
    Public Sub InitPlayback()
        BASS_ChannelStop(BassMixHandle)
    End Sub

    Public Sub Seek(ByVal TimePos As Double)
        BASS_ChannelSetPosition(BassMixHandle, BASS_ChannelSeconds2Bytes(BassMixHandle, TimePos), 0)
    End Sub

    Public Sub Play()
        BASS_ChannelPlay(BassMixHandle, 0)
    End Sub

    Public Sub [Stop]()
        BASS_ChannelStop(BassMixHandle)
    End Sub
End Class
