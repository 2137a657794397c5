''' <summary>
''' The music library: the songs of AudioLibrary, sorted by a column click. A double-click opens the
''' song in frmPlayer. Closing only hides the window unless the application is closing.
''' </summary>
Public Class frmAudioLibrary
    Public curLeft, curTop, curWidth, curHeight As Integer
    Private WithEvents Library As AudioLibraryClass
    Private ScanThread As Threading.Thread
    Private Sorter As New ListViewColumnSorter

    Private Sub frmAudioLibrary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ListView1.ListViewItemSorter = Sorter
        RefreshList()
    End Sub

    ''' <summary>
    ''' HandleCreated is included so the first bounds are stored before any move or resize. Only
    ''' Normal state is recorded, so after a minimize or maximize the fields keep the last restored
    ''' bounds.
    ''' </summary>
    Private Sub frmAudioLibrary_Bounds(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move, Me.Resize, Me.HandleCreated
        If WindowState = FormWindowState.Normal Then
            curLeft = Left : curTop = Top : curWidth = Width : curHeight = Height
        End If
    End Sub

    Private Sub frmAudioLibrary_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The player's closing handler sets this flag before it calls Close, so only that close
        ' really disposes the window.
        If Not ClosingApplicationFlag Then
            e.Cancel = True
            Hide()
        End If
    End Sub

    Public Sub RefreshList()
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        For Each Song As AudioLibraryFileHolder In AudioLibrary.AudioFilesList
            Dim Item As ListViewItem = ListView1.Items.Add(Song.Title)
            ' A field that the library file kept empty is Nothing, which AddRange would skip.
            Item.SubItems.AddRange(New String() {Song.Artist & "", Song.Album & "", Song.Year & "", Song.FilePath})
            ' The path in Tag is the key that OpenLibrarySong uses to look the song up in
            ' AudioFilesList.
            Item.Tag = Song.FilePath
        Next
        ListView1.EndUpdate()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' A click on the ascending column flips it to descending; any other click sorts ascending.
        ' Clicking one column three times gives ascending, descending, ascending.
        If e.Column = Sorter.SortColumn AndAlso Sorter.Order = SortOrder.Ascending Then
            Sorter.Order = SortOrder.Descending
        Else
            Sorter.SortColumn = e.Column
            Sorter.Order = SortOrder.Ascending
        End If
        ListView1.Sort()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 1 Then frmPlayerOBJ.OpenLibrarySong(CStr(ListView1.SelectedItems(0).Tag))
    End Sub

#Region "Scan"
    ''' <summary>Scans the library's folders for new songs on a background thread.</summary>
    Public Sub ScanNewFiles()
        ' A scan still running makes this a no-op, while a finished thread allows a new scan.
        If ScanThread IsNot Nothing AndAlso ScanThread.IsAlive Then Exit Sub
        ' BeginInvoke needs a window handle, and this can run before the window was ever shown.
        CreateHandle()
        ' Assigning the WithEvents field connects the Library_* handlers below to the library's
        ' scan events.
        Library = AudioLibrary
        ' Cleared so that an earlier EndScan does not stop this scan at once.
        Library.EndScanThread = False
        ScanThread = New Threading.Thread(Sub()
                                              Library.ScanNewFiles()
                                              ' The list is rebuilt on the UI thread once the scan
                                              ' returns.
                                              BeginInvoke(New MethodInvoker(AddressOf RefreshList))
                                          End Sub) With {.IsBackground = True}
        ScanThread.Start()
    End Sub

    ''' <summary>Ends a running scan after its current file and waits for it.</summary>
    Public Sub EndScan()
        If ScanThread Is Nothing Then Exit Sub
        AudioLibrary.EndScanThread = True
        ScanThread.Join()
    End Sub

    Private Sub Library_StartNewFilesScan(ByVal FilesCount As Integer) Handles Library.StartNewFilesScan
        ' The scan events are raised on the scan thread, so every progress bar change is sent to
        ' the UI thread.
        BeginInvoke(New MethodInvoker(Sub()
                                          ProgressBar1.Maximum = FilesCount
                                          ProgressBar1.Value = 0
                                          ProgressBar1.Visible = True
                                      End Sub))
    End Sub

    Private Sub Library_UpdateFilesScan(ByVal CurFileCount As Integer) Handles Library.UpdateFilesScan
        ' Clamped because a Value above Maximum throws.
        BeginInvoke(New MethodInvoker(Sub() ProgressBar1.Value = Math.Min(CurFileCount, ProgressBar1.Maximum)))
    End Sub

    Private Sub Library_EndFilesScan() Handles Library.EndFilesScan
        BeginInvoke(New MethodInvoker(Sub() ProgressBar1.Visible = False))
    End Sub
#End Region
End Class
