' Helpers for a BASS-based audio program. The module converts RMS to decibels and decibels to
' gain, expands placeholder paths, measures clip length, formats mm:ss text, clamps values and
' reads XML values. The small classes cover a thread-shared message stack, ListView sorting,
' saving and restoring column layout, recursive file search and copy-then-delete moves.
' VoiceFilePUSHPlayer lays voice files on one timeline: New allocates buffers and a push output
' stream, Init opens one decode stream per file, and each Push fills the output with audio from
' the highest-priority file or with silence between files. Timeline positions are byte offsets at
' 176400 bytes per second.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices


Module Util

    '-------------------------------------------------------------
    ' This function receives the RMS for the channels.
    ' ----------------

    Public Function Get_dB_From_int16RMS(ByVal lRMS As Integer, ByVal rRMS As Integer) As Double
        ' Averages the two channel values, rounded by CInt. An average of 0 would make Log10
        ' return negative infinity, so -100 dB is returned as a floor instead.
        Dim RMSVal As Integer = CInt((lRMS + rRMS) / 2)
        If RMSVal = 0 Then
            Return -100
        End If
        ' Full scale 32768 maps to 0 dB and 16384 to about -6.02 dB, so values below full scale
        ' come out negative.
        Get_dB_From_int16RMS = 20.0 * Math.Log10(RMSVal / 32768.0)
    End Function

    Public Function Get_Factor_from_dB(ByVal dB As Double) As Double
        ' Computes 2^(dB/6), treating each 6 dB as a doubling: +6 gives 2.0, 0 gives 1.0 and -12
        ' gives 0.25.
        Get_Factor_from_dB = Math.Exp(Math.Log(2) * dB / 6)
    End Function

    '-------------------------------------------------------------
    ' This Function tries to find the ABSOLUTE PATH from a RELATIVE PATH.
    ' ------------------------------------------------------------
    Public Function UTIL_GetAbsolutePath(ByVal RelativePath As String) As String
        ' Each placeholder is replaced case-insensitively wherever it appears. Text without
        ' placeholders comes back unchanged, and the result is not checked for existence.
        Dim RetValue As String = RelativePath
        RetValue = Replace(RetValue, "{AppEXE}", My.Application.Info.DirectoryPath, 1, -1, CompareMethod.Text)
        RetValue = Replace(RetValue, "{MyDocuments}", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), 1, -1, CompareMethod.Text)
        RetValue = Replace(RetValue, "{ApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), 1, -1, CompareMethod.Text)
        RetValue = Replace(RetValue, "{CommonApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), 1, -1, CompareMethod.Text)
        RetValue = Replace(RetValue, "{LocalApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), 1, -1, CompareMethod.Text)

        Return RetValue
    End Function


    '-------------------------------------------------------------
    ' This returns the length in seconds of the audio file.
    ' ------------------------------------------------
    Public Function UTIL_GetAudioFileLength(ByVal Filename As String) As Double
        Dim RetValue As Double = 0

        ' Returns 0 for a file BASS cannot open.
        Dim wStream As Integer = BASS_StreamCreateFileEX(0, Filename, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)
        If wStream <> 0 Then
            ' Mode 0 asks for the length in bytes, which BASS_ChannelBytes2Seconds converts using
            ' the stream's own sample format.
            Dim length As Integer = BASS_ChannelGetLength(wStream, 0)
            RetValue = BASS_ChannelBytes2Seconds(wStream, length)
            BASS_StreamFree(wStream)
        End If

        Return RetValue
    End Function

    '------------------------------
    ' This returns a String with the format: mm:ss
    ' --------------------
    Public Function UTIL_GetTimeDisplay(ByVal Secs As Double) As String
        Dim mm As Integer
        Dim ss As Integer

        ' 125.4 s gives "02:05". Minutes do not wrap at 60, so 3725 s gives "62:05".
        ' Rounded to whole seconds first, so 119.7 s gives "02:00", not "01:60".
        Secs = CInt(Secs)
        mm = CInt(Int(Secs / 60))
        ss = CInt(Secs - mm * 60)

        Return Format(mm, "00") & ":" & Format(ss, "00")
    End Function


    '----------------------------------------------------------------------'
    ' This function FIX the value of Value given the parameters:
    ' ------------------
    ' Those value are return fixed.
    Public Function UTIL_FixValue(ByVal Value As Double, ByVal MinValue As Double, ByVal MaxValue As Double) As Double
        ' Clamps to [MinValue, MaxValue]. The upper bound is applied last, so if MinValue exceeds
        ' MaxValue the result is MaxValue: Value 5, Min 10, Max 3 gives 3.
        Dim RetValue As Double = Value
        If RetValue < MinValue Then
            RetValue = MinValue
        End If
        If RetValue > MaxValue Then
            RetValue = MaxValue
        End If

        Return RetValue
    End Function

    Public Function ReadFloat(ByVal wObj As Xml.XmlTextReader) As Double
        ' Commas become dots, so "1,5" and "1.5" both read as 1.5. Val ignores the current culture
        ' and returns 0 for text that does not start with a number.
        Return Val(Replace(wObj.ReadString, ",", "."))
    End Function

    Public Function ReadBoolean(ByVal wObj As Xml.XmlTextReader) As Boolean
        ' Only "true", in any case and with surrounding spaces ignored, gives True; "1", "yes" or
        ' empty text give False.
        If Trim(LCase(wObj.ReadString)) = "true" Then
            Return True
        Else
            Return False
        End If
    End Function

End Module

''' <summary>
''' Passes status text between threads. Every access holds ThreadLock, and messages are kept newest
''' first.
''' </summary>
Public Class Util_ThreadMessage
    Private Class MessageClass
        Public wMessageType As MessageTypeEnum
        Public wMessage As String
    End Class
    Public Enum MessageTypeEnum
        Normal
        MustRead
    End Enum

    Dim ThreadLock As New Object
    Dim wStack As New Stack

    Public Sub SetMessage(ByVal Message As String, ByVal MessageType As MessageTypeEnum)
        SyncLock ThreadLock
            Dim NewMsg As New MessageClass
            NewMsg.wMessage = Message
            NewMsg.wMessageType = MessageType
            Me.wStack.Push(NewMsg)
        End SyncLock
    End Sub

    Public Function GetMessage() As String
        SyncLock ThreadLock
            ' Pops newest first. A MustRead message is returned at once; a Normal message is
            ' returned only if it was the last one left, otherwise it is dropped. With A (Normal),
            ' B (MustRead) and C (Normal) pushed in that order, the first call drops C and returns
            ' B, the next returns A, and a third returns an empty string.
            While Not (Me.wStack.Count <= 0)
                Dim wMessage As MessageClass = CType(Me.wStack.Pop, MessageClass)
                If wMessage.wMessageType = MessageTypeEnum.Normal Then
                    If Me.wStack.Count = 0 Then
                        Return wMessage.wMessage
                    Else
                        Continue While
                    End If
                Else
                    Return wMessage.wMessage
                End If
            End While

            Return ""
        End SyncLock
    End Function

End Class

' This class is an implementation of the 'IComparer' interface. 
' (in ListView columns) 
' (from: http://support.microsoft.com/kb/319401/en-us ) 

Public Class ListViewColumnSorter
    Implements IComparer
    ''' <summary>
    ''' Index of the subitem compared; 0 is the item's own text.
    ''' </summary>
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer
    Public Sub New()
        ' Initialize the column to '0'. 
        ColumnToSort = 0
        ' Initialize the sort order to 'none'. 
        OrderOfSort = SortOrder.None
        ' Initialize the CaseInsensitiveComparer object. 
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    ''' <summary>
    ''' Column text is compared as strings, so "10" sorts before "9". Order None makes every pair
    ''' equal.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim CompareResult As Integer
        Dim ListViewX As ListViewItem
        Dim ListViewY As ListViewItem
        ' Cast the objects to be compared to ListViewItem objects.
        ListViewX = CType(x, ListViewItem)
        ListViewY = CType(y, ListViewItem)
        ' Compare the two items.
        CompareResult = ObjectCompare.Compare(ListViewX.SubItems(ColumnToSort).Text, ListViewY.SubItems(ColumnToSort).Text)
        ' Calculate the correct return value based on the object's sort order.
        If OrderOfSort = SortOrder.Ascending Then
            Return CompareResult
        ElseIf OrderOfSort = SortOrder.Descending Then
            Return (-CompareResult)
        Else
            Return 0
        End If
    End Function
    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

End Class
' END: ListViewItemComparer

Public Class util_ListViewColumn_ReaderWriter
    ''' <summary>
    ''' Must be set before SaveToFile or LoadFromFile is called.
    ''' </summary>
    Public wList As ListView

    Public Sub SaveToFile(ByVal XmlObj As Xml.XmlTextWriter)
        Dim wStr As String = ""
        Dim wID As Integer = 0
        For Each wCol As ColumnHeader In Me.wList.Columns
            ' One element per column in the form "index;displayIndex;width", for example "2;0;120"
            ' for column 2 shown first at 120 pixels.
            wStr = CStr(wCol.Index) & ";" & CStr(wCol.DisplayIndex) & ";" & CStr(wCol.Width)
            XmlObj.WriteElementString("Column", wStr)
            wID += 1
        Next
    End Sub

    Public Sub LoadFromFile(ByVal XmlObj As Xml.XmlTextReader, ByVal EndElementString As String)
        ' Reads from the reader's current position up to the end element named EndElementString,
        ' so the caller must place the reader inside that section. Element names are matched
        ' case-insensitively.
        While XmlObj.Read
            If XmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(XmlObj.Name)
                    Case LCase("Column")
                        Dim wStr As String = XmlObj.ReadString
                        Dim wArray As String() = Split(wStr, ";")
                        ' Entries that do not split into exactly three parts are skipped. The
                        ' stored index must exist in wList.Columns.
                        If wArray.Length = 3 Then
                            Me.wList.Columns.Item(CInt(wArray(0))).DisplayIndex = CInt(wArray(1))
                            Me.wList.Columns.Item(CInt(wArray(0))).Width = CInt(wArray(2))
                        End If
                End Select
            Else
                If XmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                    If LCase(XmlObj.Name) = LCase(EndElementString) Then
                        Exit While
                    End If
                End If
            End If
        End While
    End Sub

End Class


Public Class Util_GetFilesClass
    ''' <summary>
    ''' Full paths of the matching files, cleared at the start of each GetFiles call.
    ''' </summary>
    Public FilesResult As New Collection

    ''' <summary>
    ''' The root folder first, then every subfolder in depth-first order.
    ''' </summary>
    Private DirList As New Collection

    ''' <summary>
    ''' The folder and its subfolders are collected first, then each is searched for files matching
    ''' the Extension pattern. Folders that cannot be read are skipped.
    ''' </summary>
    Public Sub GetFiles(ByVal DirPath As String, ByVal Extension As String)
        Me.FilesResult.Clear()
        Me.DirList.Clear()
        Me.DirList.Add(DirPath)
        Me.GetFolders(DirPath)

        Dim wCollection As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        For Each wDir As String In Me.DirList
            Try
                ' Extension is a wildcard pattern such as "*.mp3". Only each folder's own files
                ' are listed, because its subfolders are already in DirList.
                wCollection = My.Computer.FileSystem.GetFiles(wDir, FileIO.SearchOption.SearchTopLevelOnly, Extension)
            Catch ex As Exception
                wCollection = Nothing
            End Try

            If wCollection IsNot Nothing Then
                For Each wFile As String In wCollection
                    Me.FilesResult.Add(wFile)
                Next
            End If
        Next
    End Sub

    Private Sub GetFolders(ByVal wPath As String)
        Dim wCollection As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Try
            ' A folder whose subfolders cannot be listed ends that branch only; the rest of the
            ' tree is still walked.
            wCollection = FileIO.FileSystem.GetDirectories(wPath)
        Catch ex As Exception
            Exit Sub
        End Try

        ' Each subfolder is added before its own children, which gives depth-first order.
        For Each wFolder As String In wCollection
            Me.DirList.Add(wFolder)
            Me.GetFolders(wFolder)
        Next
    End Sub

End Class

''' <summary>
''' Copies files first and deletes their sources later in one step, so a source is removed only
''' after its copy succeeded.
''' </summary>
Public Class util_SafeFileMoveClass
    Private filesCol As New Collection
    Public Function CopyFile(ByVal src As String, ByVal dest As String) As Boolean
        Try
            ' Overwrites an existing destination. On any failure the source is not recorded and
            ' False is returned.
            My.Computer.FileSystem.CopyFile(src, dest, True)

        Catch ex As Exception
            Return False
        End Try

        Me.filesCol.Add(src)

        Return True
    End Function

    Public Function DeleteSourceFiles() As Boolean
        Dim fileName As String
        Dim Result As Boolean = True
        ' Every recorded source is tried even after a failure, and the result is False if any
        ' deletion failed. The list is not cleared, so a later call tries all of them again.
        For Each fileName In Me.filesCol
            Try
                My.Computer.FileSystem.DeleteFile(fileName)
            Catch ex As Exception
                Result = False
            End Try
        Next
        Return Result
    End Function

End Class

Public Class VoiceFilePUSHPlayer
    ''' <summary>
    ''' Bytes pushed to the output per Push call; both blocks are allocated with 12 extra bytes.
    ''' </summary>
    Private BufferSize As Integer = 100000 ' by default use a buffer of 100Kb as best size.
    ''' <summary>
    ''' Zero-filled block pushed as silence where no file plays.
    ''' </summary>
    Private EmptyDataBlock As System.IntPtr
    ''' <summary>
    ''' Receives decoded bytes from a source stream before they are pushed to the output.
    ''' </summary>
    Private BufferDataBlock As System.IntPtr
    ''' <summary>
    ''' Entries are keyed by the voice file's ID as text, so a duplicate ID makes Collection.Add
    ''' throw.
    ''' </summary>
    Private FileList As New Collection

    ' OUTPUT STREAM
    Private outStreamHandle As Integer
    Public ReadOnly Property OutStream() As Integer
        Get
            Return Me.outStreamHandle
        End Get
    End Property

    Private Class VoiceFileStream_Class
        Public vf As VoiceFileClass
        Public StreamHandle As Integer
    End Class
    ''' <summary>
    ''' Current byte offset on the output timeline, advanced by Push and set by Seek.
    ''' </summary>
    Private CurBytePos As Integer


    Public Sub Init(ByVal VoiceFileListObj As VoiceFilesListClass, Optional ByVal wBufferSize As Integer = 100000)
        ' A larger buffer gets blocks of its size; the silence block is cleared again.
        If wBufferSize > Me.BufferSize Then
            Me.EmptyDataBlock = Marshal.ReAllocHGlobal(Me.EmptyDataBlock, New IntPtr(wBufferSize + 12))
            Me.BufferDataBlock = Marshal.ReAllocHGlobal(Me.BufferDataBlock, New IntPtr(wBufferSize + 12))
            Marshal.Copy(New Byte(wBufferSize - 1) {}, 0, Me.EmptyDataBlock, wBufferSize)
        End If
        ' A smaller size keeps the existing larger blocks and only lowers BufferSize.
        Me.BufferSize = wBufferSize
        Dim wFilesToPlay As Collection = VoiceFileListObj.GetFileCollection
        ' Streams of an earlier Init are freed before the list is refilled.
        Me.Stop()
        Me.FileList.Clear()
        For Each vf As VoiceFileClass In wFilesToPlay
            Dim wFileStream As New VoiceFileStream_Class
            wFileStream.vf = vf
            ' A handle of 0 means the file could not be opened; the entry is still listed, and
            ' Stop skips it.
            wFileStream.StreamHandle = BASS_StreamCreateFileEX(0, vf.Filename, 0, 0, BASS_MP3_SETPOS Or BASS_STREAM_DECODE)
            If vf.TreatAsMono = True Then
                ' Mono files get a DSP on their decode stream, with MonoChannel passed as its user
                ' value.
                BASS_ChannelSetDSP(wFileStream.StreamHandle, get_MakeMonoDSP_memaddress(), vf.MonoChannel, 0)
            End If
            Me.FileList.Add(wFileStream, CStr(vf.ID), Nothing, Nothing)
        Next
    End Sub


    Public Sub Seek(ByVal TimePos As Double)
        ' Converts seconds to bytes at 4 bytes per frame, rounded down to a frame boundary: 1.5 s
        ' gives 264600.
        Me.CurBytePos = Me.util_FixByteNumber(CInt(TimePos * 44100 * 4))
    End Sub

    ''' <summary>
    ''' Frees each source stream and empties the list. The output stream and memory blocks stay
    ''' allocated, so Init can fill the list again.
    ''' </summary>
    Public Sub [Stop]()
        For Each wfs As VoiceFileStream_Class In Me.FileList
            If wfs.StreamHandle <> 0 Then
                BASS_StreamFree(wfs.StreamHandle)
            End If
        Next
        Me.FileList.Clear()
    End Sub


    ''' <summary>
    ''' Returns how far the timeline advances from CurBytePos, or -1 when no file plays at or after
    ''' that time. With WriteBuffer False nothing is sent; the handle of the playing stream is
    ''' recorded instead for GetUsedFilesList.
    ''' </summary>
    Private Function PushData(ByVal CurBytePos As Integer, ByVal MaxBytes As Integer, Optional ByVal WriteBuffer As Boolean = True) As Integer
        Dim curStreamBytePos As Integer
        ' 44100 frames of 2 channels by 2 bytes give 176400 bytes per second, so 352800 is 2.0 s.
        Dim curTime As Double = CurBytePos / (176400)
        Dim currentStream As Integer = util_GetFileStreamAt(curTime, curStreamBytePos)
        Dim toWrite As Integer
        If currentStream <> 0 Then
            ' Seeks only when the stream is more than 10 bytes from the wanted position, so
            ' consecutive reads continue without seeking every time.
            If Math.Abs(BASS_ChannelGetPosition(currentStream, 0) - curStreamBytePos) > 10 Then
                BASS_ChannelSetPosition(currentStream, curStreamBytePos, 0) ' seek to last played byte into stream!
            End If
            toWrite = CInt(UTIL_FixValue(Me.util_DataAvailable(currentStream), 0, MaxBytes))
            If toWrite <> 0 Then
                If WriteBuffer = True Then
                    BASS_ChannelGetData(currentStream, Me.BufferDataBlock, toWrite) 'put (toWrite) bytes of current stream data into (BufferDataBlock)
                    BASS_StreamPutData(Me.outStreamHandle, Me.BufferDataBlock, toWrite) 'push data to output stream.
                End If
            Else
                ' With nothing left to read, 176 bytes of silence (1 ms) are pushed so the loop in
                ' Push still moves forward.
                toWrite = util_FixByteNumber(176)
                If WriteBuffer = True Then
                    BASS_StreamPutData(Me.outStreamHandle, Me.EmptyDataBlock, toWrite) 'push (null)data to output stream.
                End If
            End If
            If WriteBuffer = False Then
                Try
                    ' Str gives the same key for the same handle, so a repeat Add throws
                    ' ArgumentException, which is ignored; each handle is recorded once.
                    Me.UsedStreamList.Add(Str(currentStream), Str(currentStream), Nothing, Nothing)
                Catch ex As ArgumentException

                End Try
            End If
            Return toWrite
        Else
            'search for next stream
            Dim nextStream As VoiceFileStream_Class = util_GetNextFileOBJ(curTime)
            If nextStream IsNot Nothing Then
                ' Fills silence up to the next file's start: at 2.0 s with the next file at 2.5 s
                ' this is 88200 bytes, capped at MaxBytes and rounded to a frame. A file starting
                ' right now gives 0, which is replaced by 176 bytes.
                toWrite = CInt((nextStream.vf.StartTime - curTime) * 44100 * 4) 'calc. required blank space.
                If toWrite > MaxBytes Then toWrite = MaxBytes
                toWrite = util_FixByteNumber(toWrite)
                If toWrite = 0 Then toWrite = util_FixByteNumber(176)
                If WriteBuffer = True Then
                    BASS_StreamPutData(Me.outStreamHandle, Me.EmptyDataBlock, toWrite) 'push (null)data to output stream.
                End If
                Return toWrite

            Else
                'No next stream exist so finished!
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Pushes BufferSize bytes in chunks from PushData and advances CurBytePos. Returns False once
    ''' nothing is left to play, which can happen after part of the buffer was pushed.
    ''' </summary>
    Public Function Push() As Boolean
        Dim BytesWritten As Integer
        Dim BytesToWrite As Integer = Me.BufferSize

        While BytesToWrite > 0
            BytesWritten = PushData(Me.CurBytePos, BytesToWrite)
            If BytesWritten < 0 Then
                Return False
            End If
            BytesToWrite = BytesToWrite - BytesWritten
            Me.CurBytePos = Me.CurBytePos + BytesWritten
        End While

        Return True
    End Function

    ''' <summary>
    ''' Handles of streams reached during a dry run, keyed by Str(handle).
    ''' </summary>
    Dim UsedStreamList As New Collection
    ''' <summary>
    ''' Walks the whole timeline from 0 without writing, then maps each recorded handle back to its
    ''' voice file's ID. The position here is a local variable, not the player's CurBytePos.
    ''' </summary>
    Public Function GetUsedFilesList() As Collection
        Dim BytesToWrite As Integer = Me.BufferSize
        Dim CurBytePos As Integer
        CurBytePos = 0
        Me.UsedStreamList.Clear()
        Dim Out As Integer
        While 1 > 0
            ' 1764000 bytes is ten seconds at 176400 bytes per second.
            Out = PushData(CurBytePos, 1764000, False)
            If Out = -1 Then
                Exit While
            End If
            CurBytePos += Out
        End While

        Dim wResult As New Collection
        For Each wS As String In Me.UsedStreamList
            ' Val reads back the number written by Str, which carries a leading space.
            Dim Handle As Integer = CInt(Val(wS))
            For Each wfs As VoiceFileStream_Class In Me.FileList
                If wfs.StreamHandle = Handle Then
                    wResult.Add(wfs.vf.ID, Nothing, Nothing, Nothing)
                    Exit For
                End If
            Next

        Next

        Return wResult
    End Function

    ''' <summary>
    ''' Picks the file with the earliest StartTime at or after curTime. On equal start times the
    ''' higher Priority wins, and on equal Priority the earlier entry in FileList is kept. Nothing
    ''' is returned when every file starts earlier.
    ''' </summary>
    Private Function util_GetNextFileOBJ(ByVal curTime As Double) As VoiceFileStream_Class
        Dim wResult As VoiceFileStream_Class = Nothing
        For Each wFs As VoiceFileStream_Class In Me.FileList
            If wFs.vf.StartTime >= curTime Then
                If wResult Is Nothing Then
                    wResult = wFs
                Else
                    If wFs.vf.StartTime < wResult.vf.StartTime Then
                        wResult = wFs
                    Else
                        If wFs.vf.StartTime = wResult.vf.StartTime AndAlso wFs.vf.Priority > wResult.vf.Priority Then
                            wResult = wFs
                        End If
                    End If
                End If
            End If
        Next
        Return wResult
    End Function

    ''' <summary>
    ''' Among files whose span [StartTime, StartTime + Length) contains curTime and whose stream
    ''' still has bytes at that offset, picks the highest Priority, keeping the earlier entry on
    ''' ties. Returns its handle, or 0 if no file plays then, and sets streamBytePos to the offset
    ''' inside the file; 1.0 s in is 176400 bytes for 44100 Hz stereo.
    ''' </summary>
    Private Function util_GetFileStreamAt(ByVal curTime As Double, ByRef streamBytePos As Integer) As Integer
        Dim wResult As VoiceFileStream_Class = Nothing
        For Each wFs As VoiceFileStream_Class In Me.FileList
            If curTime >= wFs.vf.StartTime And curTime < wFs.vf.StartTime + wFs.vf.Length Then
                streamBytePos = BASS_ChannelSeconds2Bytes(wFs.StreamHandle, curTime - wFs.vf.StartTime)
                If BASS_ChannelGetLength(wFs.StreamHandle, 0) - streamBytePos > 0 Then
                    'wFs is candidate to be played
                    If wResult Is Nothing Then
                        wResult = wFs
                    Else
                        If wFs.vf.Priority > wResult.vf.Priority Then
                            wResult = wFs
                        End If
                    End If
                End If
            End If
        Next

        If wResult IsNot Nothing Then
            ' Recomputed for the chosen file, because the loop may last have set it for another
            ' candidate.
            streamBytePos = BASS_ChannelSeconds2Bytes(wResult.StreamHandle, curTime - wResult.vf.StartTime)
            Return wResult.StreamHandle
        Else
            Return 0
        End If
    End Function

    Private Function util_DataAvailable(ByVal wStream As Integer) As Integer
        ' Bytes left between the stream's current position and its end.
        Return BASS_ChannelGetLength(wStream, 0) - BASS_ChannelGetPosition(wStream, 0)
    End Function

    Private Function util_FixByteNumber(ByVal byteNumber As Integer) As Integer
        ' Rounds down to a multiple of 4 so only whole stereo frames are pushed: 177 and 179 both
        ' give 176.
        If byteNumber Mod (4) <> 0 Then
            Return CInt(Int(byteNumber / 4) * 4)
        Else
            Return byteNumber
        End If
    End Function

    Public Sub New()
        ' ok, init player and begin pushing voices

        'allocate a cleared block
        Me.EmptyDataBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.BufferSize + 12)
        Me.BufferDataBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.BufferSize + 12)

        Dim BuffArr() As Integer
        ' A bound of BufferSize/4 gives BufferSize/4 + 1 integers. Copying BufferSize/4 of them
        ' zeroes exactly BufferSize bytes, for example 25000 integers, or 100000 bytes, by
        ' default.
        ReDim BuffArr(CInt(Me.BufferSize / 4))
        System.Runtime.InteropServices.Marshal.Copy(BuffArr, 0, Me.EmptyDataBlock, CInt(Me.BufferSize / 4))

        ' create an output stream
        Me.outStreamHandle = BASS_StreamCreate(44100, 2, BASS_STREAM_DECODE, -1, 0)
    End Sub

End Class
