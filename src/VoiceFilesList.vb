Option Strict On
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Runtime.InteropServices

Public Class VoiceFileClass

  'Used in MonoCheck Function - ChannelWithData
  ' If the normalised RMS of this Channel is 10dB higher than the other Channel, then
  ' treat this Channel as having the audio
  Private Const dB_Difference_For_Mono As Integer = 10

#Region "Properties"
  ''' <summary>
  ''' The fields are ReadOnly, so changing a take means building a new instance, as UpdateFilesPath
  ''' does.
  ''' </summary>
  Public ReadOnly StartTime As Double
  Public ReadOnly Filename As String
  Public ReadOnly Priority As Integer

  Public ReadOnly ID As Integer
  Public ReadOnly Length As Double = 0

  Public ReadOnly TreatAsMono As Boolean = False
  Public ReadOnly MonoChannel As Integer = 0
#End Region

#Region "New"
  Public Sub New(ByVal wFilename As String, ByVal wStartTime As Double, ByVal wPriority As Integer, ByVal wId As Integer)
    StartTime = wStartTime
    Filename = wFilename
    Priority = wPriority
    ID = wId

    '' Determine whether the file is mono or not - if it is, then we need to send the
    '' Mono data to both left and right channels because Bass seems to store mono 
    '' audio in just the right channel

    Dim streamhandle As Integer = BassMain.BASS_StreamCreateFileEX(0, wFilename, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)

    'If stream not loaded then exit
    If streamhandle = 0 Then Exit Sub
    'Get Length of Stream - Increases Speed
    Dim BytesBackgroundLen As Integer = BassMain.BASS_ChannelGetLength(streamhandle, 0)
    ' BASS returns -1 when the length is unknown; Length then stays 0, which GetLength and
    ' playback treat as a zero-length take.
    If BytesBackgroundLen <> -1 Then
      Length = BassMain.BASS_ChannelBytes2Seconds(streamhandle, BytesBackgroundLen)
    End If

    ' A ReadOnly field can be passed ByRef only inside New, which lets IsStreamMono set
    ' MonoChannel.
    TreatAsMono = IsStreamMono(streamhandle, MonoChannel)

    'Dont need stream anymore
    BassMain.BASS_StreamFree(streamhandle)

  End Sub
  Private Function IsStreamMono(ByVal wStream As Integer, ByRef ChannelWithData As Integer) As Boolean
    Const DataLength As Integer = 20000
    Dim b As Integer
    Dim Amplitude As Integer
    Dim TotalLeft, TotalRight As Double
    Dim NumberOfLoops As Integer

    '' 1. Loop through the stream
    '' 2. Copy the sample data to a Short array for easy manipulation
    '' 3. Find the max amplitude of each channel in the block
    '' 4. Take the RMS of these maxima and convert it to dB
    '' 5. If one channel is 10 dB higher than the other, treat the stream as mono
    ''    using that channel (0 = left, 1 = right)

    Dim DataPtr As IntPtr
    ' This Length is a local byte count and hides the Length field inside this function.
    Dim BA() As Short, MaxLeftA, MaxRightA, Length, TotalLength, NumSamples As Integer, Position As Integer = 0

    NumberOfLoops = 0

    TotalLeft = 0
    TotalRight = 0

    'Create Memory Buffer for BASS data
    DataPtr = Marshal.AllocHGlobal(DataLength + dB_Difference_For_Mono)

    ' 20000 bytes hold 10000 Short samples. Left and right are interleaved, so each block holds
    ' 5000 frames.
    NumSamples = CInt(DataLength / 2)

    ReDim BA(NumSamples)

    'Get length in bytes of whole stream
    TotalLength = BassMain.BASS_ChannelGetLength(wStream, 0)

    'Find first length we are checking
    Length = TotalLength - Position
    ' Only whole blocks are measured; any tail shorter than DataLength is not examined.
    While Length > DataLength
      'Extract Data from stream
      BassMain.BASS_ChannelGetData(wStream, DataPtr, DataLength)

      'Copy unmanaged data to BA()
      Marshal.Copy(DataPtr, BA, 0, NumSamples)

      'Get Max amplitude
      MaxLeftA = 0
      MaxRightA = 0
      ' Step 2 because even indexes are left samples and odd indexes are right samples.
      For b = 0 To NumSamples - 1 Step 2

        'Left Channel
        Amplitude = Math.Abs(CInt(BA(b)))
        If Amplitude > MaxLeftA Then MaxLeftA = Amplitude

        'Right
        Amplitude = Math.Abs(CInt(BA(b + 1)))
        If Amplitude > MaxRightA Then MaxRightA = Amplitude

      Next

      NumberOfLoops += 1
      ' The sum of squared block maxima is averaged and square-rooted below, giving the RMS of the
      ' per-block peaks.
      TotalLeft += MaxLeftA * MaxLeftA
      TotalRight += MaxRightA * MaxRightA

      'Increase Position, Length
      Position += DataLength * 2
      BassMain.BASS_ChannelSetPosition(wStream, Position, 0)
      Length = TotalLength - Position

    End While

    'Free Memory
    Marshal.FreeHGlobal(DataPtr)

    ' NumberOfLoops stays 0 when the stream is no longer than one 20000-byte block, so short files
    ' always count as stereo and MonoChannel stays 0.
    If NumberOfLoops > 0 Then
      TotalLeft = Math.Sqrt(TotalLeft / NumberOfLoops)
      TotalRight = Math.Sqrt(TotalRight / NumberOfLoops)

      'Was accidentally doing -96 + dB so that when a proerly mastered file should be 0db would be -6db
      TotalLeft = 96 - Math.Abs(Util.Get_dB_From_int16RMS(CInt(TotalLeft), CInt(TotalLeft)))
      TotalRight = 96 - Math.Abs(Util.Get_dB_From_int16RMS(CInt(TotalRight), CInt(TotalRight)))

      ' The test is strict. For example, left 90 and right 75 differ by 15, so the stream is mono
      ' on the left (0). A gap of exactly 10 is treated as stereo.
      If TotalLeft - TotalRight > dB_Difference_For_Mono Then
        'Left Channel is the good one
        ChannelWithData = 0
        Return True
      ElseIf TotalRight - TotalLeft > dB_Difference_For_Mono Then
        'RIGHT CHANNEL HAS MORE DATA
        ChannelWithData = 1
        Return True
      Else
        Return False
      End If
    Else
      'Cant Detect Mono
      Return False
    End If

  End Function
  ''' <summary>
  ''' This reads child elements until the end element named EndElementString, matching
  ''' case-insensitively. Elements that are missing keep their defaults (Nothing, 0, False). Any
  ''' saved ID is ignored; the ID comes from wID.
  ''' </summary>
  Public Sub New(ByVal xmlObj As System.Xml.XmlTextReader, ByVal wID As Integer, ByVal EndElementString As String)
    ID = wID

    Do While xmlObj.Read

      If xmlObj.NodeType = Xml.XmlNodeType.Element Then

        Select Case LCase(xmlObj.Name)
          Case LCase("Filename")
            Filename = xmlObj.ReadString

          Case LCase("StartTime")
            StartTime = Util.ReadFloat(xmlObj)

          Case LCase("Priority")
            Priority = CInt(Util.ReadFloat(xmlObj))

          Case LCase("Length")
            Length = Util.ReadFloat(xmlObj)

          Case LCase("TreatAsMono")
            TreatAsMono = Util.ReadBoolean(xmlObj)

          Case LCase("MonoChannel")
            MonoChannel = CInt(Util.ReadFloat(xmlObj))

        End Select

      ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement AndAlso _
        LCase(xmlObj.Name) = LCase(EndElementString) Then
        Exit Do
      End If

    Loop

  End Sub
#End Region

#Region "Save To XML"
  ''' <summary>
  ''' CStr formats with the current culture, so Util.ReadFloat and ReadBoolean must accept that
  ''' format when loading.
  ''' </summary>
  Public Sub SaveToXML(ByVal xmlObj As System.Xml.XmlTextWriter)

    xmlObj.WriteElementString("StartTime", CStr(StartTime))
    xmlObj.WriteElementString("Filename", Filename)
    xmlObj.WriteElementString("Priority", CStr(Priority))
    xmlObj.WriteElementString("ID", CStr(ID))
    xmlObj.WriteElementString("Length", CStr(Length))
    xmlObj.WriteElementString("TreatAsMono", CStr(TreatAsMono))
    xmlObj.WriteElementString("MonoChannel", CStr(MonoChannel))

  End Sub
#End Region


End Class
Public Class VoiceFilesListClass
  'Different instances of this class are used to group together the starttime and file data
  'of a voice recording.

  'The instance of this class and VoiceFileClass are GENERIC and
  'get their meaning from the class that uses it.

  Protected PriorityCounter As Integer = 0
  '=====================
  Protected VoiceFileIDCounter As Integer = 0
  '=====================

  Protected VoiceFileCollection As New Collection

#Region "New, Add Recording, Remove Recording, Update Files Path"
  ''' <summary>
  ''' A priority of -1 means "next in sequence", so later takes outrank earlier ones during
  ''' playback. An explicit priority does not advance the counter.
  ''' </summary>
  Public Sub AddRecording(ByVal FileName As String, ByVal StartTime As Double, Optional ByVal Priority As Integer = -1)
    If Priority = -1 Then
      Priority = PriorityCounter
      PriorityCounter += 1
    End If

    Dim newItem As VoiceFileClass = New VoiceFileClass(FileName, StartTime, Priority, VoiceFileIDCounter)
    ' Str puts a leading space before non-negative numbers (" 5"), so Trim is needed. RemoveFile
    ' and GetFileCollection build keys the same way.
    VoiceFileCollection.Add(newItem, Trim(Str(VoiceFileIDCounter)))
    VoiceFileIDCounter += 1
  End Sub
  ''' <summary>
  ''' The clone gets its own collection but shares the same VoiceFileClass objects, which cannot
  ''' change.
  ''' </summary>
  Public Function GetCloneObj() As VoiceFilesListClass
    Dim x As New VoiceFilesListClass
    x.PriorityCounter = PriorityCounter
    x.VoiceFileIDCounter = VoiceFileIDCounter
    x.VoiceFileCollection = GetFileCollection()
    Return x
  End Function
  Public Function GetFileCollection() As Collection
    Dim Newcollection As New Collection
    For Each sf As VoiceFileClass In Me.VoiceFileCollection
      Newcollection.Add(sf, Trim(Str((sf.ID))))
    Next
    Return Newcollection
  End Function
  Public Sub RemoveFile(ByVal ID As Long)
    ' An ID that is not in the collection is ignored without error.
    On Error Resume Next
    Me.VoiceFileCollection.Remove(Trim(Str((ID))))
  End Sub
  ''' <summary>
  ''' This returns the latest end time, or 0 when the list is empty. For example, a take starting at
  ''' 2.0 with length 3.5 ends at 5.5.
  ''' </summary>
  Public Function GetLength() As Double
    Dim l As Double = 0
    For Each x As VoiceFileClass In VoiceFileCollection
      If x.Length + x.StartTime > l Then l = x.Length + x.StartTime
    Next
    Return l
  End Function
  Public Sub UpdateFilesPath(ByVal newPath As String)
    Dim NewCollection As New Collection
    Dim newFilename As String
    Dim newSF As VoiceFileClass
    For Each sf As VoiceFileClass In VoiceFileCollection
      newFilename = newPath & "\" & System.IO.Path.GetFileName(sf.Filename)
      ' Rebuilding reopens each file at its new location, so Length and mono detection are
      ' measured again. A file that fails to open gets length 0 and is treated as stereo.
      newSF = New VoiceFileClass(newFilename, sf.StartTime, sf.Priority, sf.ID)
      NewCollection.Add(newSF, Trim(Str((sf.ID))))
    Next
    Me.VoiceFileCollection = NewCollection
  End Sub

#End Region

#Region "Save / Load Settings"
  Public Sub LoadFromXML(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
    Dim currentPriority As Integer = 0

    VoiceFileIDCounter = 0
    VoiceFileCollection.Clear()
    PriorityCounter = 0

    ' An empty list element has no children or end element to wait for.
    If xmlObj.IsEmptyElement Then Exit Sub

    Do While xmlObj.Read
      If xmlObj.NodeType = Xml.XmlNodeType.Element Then

        If LCase(xmlObj.Name) = LCase("VoiceFile") Then
          ' IDs are renumbered from 0 in file order. Entries with an empty filename are dropped
          ' without using up an ID.
          Dim newVoiceFileState As New VoiceFileClass(xmlObj, VoiceFileIDCounter, "VoiceFile")

          If newVoiceFileState.Filename <> "" Then
            If newVoiceFileState.Priority > currentPriority Then
              currentPriority = newVoiceFileState.Priority
            End If
            VoiceFileCollection.Add(newVoiceFileState, Trim(Str((VoiceFileIDCounter))))
            VoiceFileIDCounter += 1
          End If
        End If

      ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement AndAlso _
           LCase(xmlObj.Name) = LCase(EndElementString) Then
        Exit Do
      End If
    Loop

    ' New takes must outrank loaded ones. For example, loaded priorities 0, 3 and 1 give a counter
    ' of 4.
    PriorityCounter = currentPriority + 1
  End Sub
  Public Sub SaveToXML(ByVal xmlObj As System.Xml.XmlTextWriter)
    Dim currentPriority As Integer = 0

    For Each VFile As VoiceFileClass In VoiceFileCollection

      xmlObj.WriteStartElement("VoiceFile")
      ' "Item" is only the position in the list; LoadFromXML does not read it.
      xmlObj.WriteAttributeString("Item", CStr(currentPriority))

      'Save Data
      VFile.SaveToXML(xmlObj)

      xmlObj.WriteEndElement()

      currentPriority += 1
    Next

  End Sub
#End Region

End Class
''' <summary>
''' The playback comparisons use VoiceFileOBJ.Priority, not this Priority field.
''' </summary>
Public Class VFStackClass
  Public StreamHandle As Integer
  Public Priority As Integer
  Public VoiceFileOBJ As VoiceFileClass
End Class
Public Class VoiceFilesPlayerClass


#Region "DLL Function Calls"
#End Region

  Public Structure VoiceFileHolderStruct
    Public StreamHandle As Integer
    Public VoiceFileOBJ As VoiceFileClass
  End Structure

#Region "Attributes"
  Public ReadOnly BassMixHandle As Integer

  Public VoiceFilesList As VoiceFilesListClass

  Public wClock As PlayerClockClass

  Private ThreadLock As Object = New Object()
  Private PlayerThread As System.Threading.Thread
  Private IsPlaying As Boolean = False

  Private Stack As New Collection

  Private SortedVFList() As VoiceFileHolderStruct

  Private VoiceFilesCOUNT As Integer

  Private NextVoiceFileI As Integer = -1

  Private TopOfStackOBJ As VFStackClass
#End Region

#Region "Props"
  Public Property Level() As Integer
    Get
      Dim Volume As Single
      BassMain.BASS_ChannelGetAttribute(BassMixHandle, BASS_ATTRIB_VOL, Volume)
      ' Volume 0..1 is shown as 0..100; for example, setting 75 stores 0.75.
      Return CInt(Volume * 100)
    End Get
    Set(ByVal value As Integer)
      BassMain.BASS_ChannelSetAttribute(BassMixHandle, BASS_ATTRIB_VOL, CSng(value / 100))
    End Set
  End Property
#End Region

#Region "Seek, Stop and Init Playback"
  Public Sub Seek(ByVal TimePos As Double)
    Dim vfIndex As Integer
    Dim newStackItem As VFStackClass

    ' Seek only works while stopped and after InitPlayback has filled SortedVFList.
    If IsPlaying Then
      Exit Sub
    End If

    NextVoiceFileI = -1
    ' A seek replaces what an earlier seek put on the stack.
    Stack.Clear()

    '1. If there are files
    If VoiceFilesCOUNT > 0 Then
      '2. IF the timepos < 0 Then just put initial sequence in place.
      If TimePos <= 0 Then
        NextVoiceFileI = 0
        Stack.Clear()
        Exit Sub
      End If

      '3. Find Next File to be played. - Voiceslistindex
      For vfIndex = 0 To SortedVFList.Length - 1
        ' The first take starting strictly after TimePos is next. If none does, NextVoiceFileI
        ' stays -1 and nothing more is scheduled.
        If SortedVFList(vfIndex).VoiceFileOBJ.StartTime > TimePos Then
          NextVoiceFileI = vfIndex
          Exit For
        End If
      Next
      '4. Find all those previous files that should still be playing. - Voiceslistindex
      For vfIndex = 0 To vfIndex - 1
        ' A take whose end is at or after TimePos is put on the stack so PlayThread can make it
        ' the top take.
        If SortedVFList(vfIndex).VoiceFileOBJ.Length + SortedVFList(vfIndex).VoiceFileOBJ.StartTime >= TimePos Then

          newStackItem = New VFStackClass
          newStackItem.Priority = vfIndex * 100
          newStackItem.StreamHandle = SortedVFList(vfIndex).StreamHandle
          newStackItem.VoiceFileOBJ = SortedVFList(vfIndex).VoiceFileOBJ
          ' The stream handle is the key, so a handle can be on the stack only once.
          Stack.Add(newStackItem, Str(newStackItem.StreamHandle))

        End If
      Next
    End If
  End Sub
  Public Sub [Stop]()
    SyncLock (Me.ThreadLock)
      NextVoiceFileI = -1
      Stack.Clear()
      ' Every take's stream is freed once: those on the stack, those still waiting and those a
      ' seek skipped.
      If SortedVFList IsNot Nothing Then
        For Each vf As VoiceFileHolderStruct In SortedVFList
          BassMain.BASS_StreamFree(vf.StreamHandle)
        Next
      End If
    End SyncLock

    ' The player thread sees the empty stack and ends; Seek waits for that.
    If PlayerThread IsNot Nothing AndAlso PlayerThread.IsAlive Then PlayerThread.Join()
    IsPlaying = False

  End Sub
  Public Sub InitPlayback()

    If IsPlaying Then
      Exit Sub
    End If

    ' A Thread can be started only once, so each playback needs a new one.
    PlayerThread = New System.Threading.Thread(AddressOf Me.PlayThread)

    Dim vfIndex As Integer = 0
    Dim vfList As Collection = VoiceFilesList.GetFileCollection
    Dim tempVFOBJ As VoiceFileClass
    Dim tf As New VoiceFileHolderStruct
    Dim SortFlag As Integer
    Dim DataPtr As IntPtr

    ' Create buffer for pre-reading audio data
    DataPtr = Marshal.AllocHGlobal(110000)

    VoiceFilesCOUNT = vfList.Count
    TopOfStackOBJ = Nothing

    'If there are VoiceFiles Then Load Stream of each file into array
    If vfList.Count > 0 Then
      ReDim SortedVFList(vfList.Count - 1)
      For Each tempVFOBJ In vfList
        SortedVFList(vfIndex).VoiceFileOBJ = tempVFOBJ

        SortedVFList(vfIndex).StreamHandle = BassMain.BASS_StreamCreateFileEX(0, tempVFOBJ.Filename, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)

        If tempVFOBJ.TreatAsMono Then
          ' MonoChannel is passed to the DSP as its user value.
          BassMain.BASS_ChannelSetDSP(SortedVFList(vfIndex).StreamHandle, get_MakeMonoDSP_memaddress(), tempVFOBJ.MonoChannel, 0)
        End If

        BASSmix.BASS_Mixer_StreamAddChannel(BassMixHandle, SortedVFList(vfIndex).StreamHandle, 0)
        BassMain.BASS_ChannelPlay(SortedVFList(vfIndex).StreamHandle, 0)

        '' Stop the stream, when creating with BASS_STREAM_PRESCAN bass automatically reads first
        '' 40 ms of audio

        BassMain.BASS_ChannelStop(SortedVFList(vfIndex).StreamHandle)

        '' Collect far more audio data so bass can finish preparing for playing
        BassMain.BASS_ChannelGetData(SortedVFList(vfIndex).StreamHandle, DataPtr, 100000)

        vfIndex += 1
      Next

      'Sort list by Starttime
      Do
        ' Swaps happen only on a strictly greater StartTime, so takes with equal start times keep
        ' their collection order.
        SortFlag = 0
        'SortFlag Determines whether a change has been made
        For vfIndex = 0 To SortedVFList.Length - 2
          If SortedVFList(vfIndex).VoiceFileOBJ.StartTime > SortedVFList(vfIndex + 1).VoiceFileOBJ.StartTime Then
            tf = SortedVFList(vfIndex)
            SortedVFList(vfIndex) = SortedVFList(vfIndex + 1)
            SortedVFList(vfIndex + 1) = tf
            SortFlag = 1
          End If
        Next
      Loop While SortFlag = 1

      NextVoiceFileI = 0
    Else
      NextVoiceFileI = -1
    End If

    'Free Memory
    Marshal.FreeHGlobal(DataPtr)

  End Sub
#End Region

  Public Sub Play()
    If IsPlaying Then
      Exit Sub
    Else
      IsPlaying = True

      ' InitPlayback must run first, because it creates PlayerThread.
      PlayerThread.Start()
    End If

  End Sub
  Private Sub PlayThread()
    Dim newStackItem As VFStackClass
    Dim VoiceFileOBJ As VFStackClass
    Dim stack_voicefile As VFStackClass


    ' This polls the clock until nothing is pending and the stack is empty. All stack changes
    ' happen under ThreadLock so Stop cannot run in the middle of one.
    Do While Stack.Count <> 0 Or NextVoiceFileI <> -1

      SyncLock (Me.ThreadLock)
        'Check if there are more files to play and if so add to stack.
        If NextVoiceFileI <> -1 Then

          'We are still in playback Range
          If wClock.GetTime >= SortedVFList(NextVoiceFileI).VoiceFileOBJ.StartTime Then
            'Add to Stack
            newStackItem = New VFStackClass
            newStackItem.Priority = NextVoiceFileI * 100
            newStackItem.StreamHandle = SortedVFList(NextVoiceFileI).StreamHandle
            newStackItem.VoiceFileOBJ = SortedVFList(NextVoiceFileI).VoiceFileOBJ
            Stack.Add(newStackItem, Str(newStackItem.StreamHandle))

            'Then Play the file in the stack
            If TopOfStackOBJ Is Nothing Then

            ElseIf newStackItem.VoiceFileOBJ.Priority <= TopOfStackOBJ.VoiceFileOBJ.Priority Then
              ' A take whose priority is not higher is only queued; it can become audible when the
              ' current top take finishes.
              GoTo SkipPlay
            Else
              ' A higher-priority take takes over from the current top take.
              BassMain.BASS_ChannelStop(TopOfStackOBJ.StreamHandle)
            End If

            BassMain.BASS_ChannelPlay(newStackItem.StreamHandle, 0)
            ' Seeking by clock offset keeps a take in sync when the clock has already passed its
            ' StartTime. For example, clock 12.3 and start 12.0 give a seek to 0.3 s.
            util_StreamSeek(newStackItem.StreamHandle, wClock.GetTime - newStackItem.VoiceFileOBJ.StartTime)
            TopOfStackOBJ = newStackItem

SkipPlay:
            NextVoiceFileI += 1
            If NextVoiceFileI > SortedVFList.Length - 1 Then NextVoiceFileI = -1
          End If

        End If

        'If Top item on list has finished then release from list
        If TopOfStackOBJ IsNot Nothing AndAlso _
           wClock.GetTime > TopOfStackOBJ.VoiceFileOBJ.StartTime + TopOfStackOBJ.VoiceFileOBJ.Length Then
          ' Releasing the top take leaves the selection below to choose a new one in the same
          ' pass.
          BassMain.BASS_StreamFree(TopOfStackOBJ.StreamHandle)
          TopOfStackOBJ = Nothing
        End If

        'If another item on list has finished then release from list
        For Each VoiceFileOBJ In Stack
          If wClock.GetTime > VoiceFileOBJ.VoiceFileOBJ.StartTime + _
                               VoiceFileOBJ.VoiceFileOBJ.Length Then
            BassMain.BASS_StreamFree(VoiceFileOBJ.StreamHandle)
            Stack.Remove(Str(VoiceFileOBJ.StreamHandle))
          End If
        Next

        'If there is no topitem on list then go through list and find new Topitem.
        If TopOfStackOBJ Is Nothing Then
          For Each stack_voicefile In Stack
            If TopOfStackOBJ Is Nothing Then
              TopOfStackOBJ = stack_voicefile
            ElseIf stack_voicefile.VoiceFileOBJ.Priority > TopOfStackOBJ.VoiceFileOBJ.Priority Then
              TopOfStackOBJ = stack_voicefile
            End If
          Next
          'Start Playing New Topitem
          If TopOfStackOBJ IsNot Nothing Then

            BassMain.BASS_ChannelPlay(TopOfStackOBJ.StreamHandle, 0)
            ' The new top take resumes at the current clock offset, not where it last stopped.
            util_StreamSeek(TopOfStackOBJ.StreamHandle, wClock.GetTime - TopOfStackOBJ.VoiceFileOBJ.StartTime)


          End If
        End If

      End SyncLock


    Loop

    ' Clearing the flag after a natural end allows Seek, InitPlayback and Play again.
    IsPlaying = False

  End Sub
  Private Sub util_StreamSeek(ByVal wStream As Integer, ByVal TimePos As Double)
    BassMain.BASS_ChannelSetPosition(wStream, BassMain.BASS_ChannelSeconds2Bytes(wStream, TimePos), 0)

  End Sub

  Public Sub New(ByVal wVoiceFilesList As VoiceFilesListClass)
    BassMixHandle = BASSmix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)
    Me.VoiceFilesList = wVoiceFilesList
  End Sub
End Class
