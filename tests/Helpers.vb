Imports System.Runtime.InteropServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts and closes the program as a user would, and makes test audio with ffmpeg.</summary>
Public Class TestProgram
    Public Shared ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Public Shared ReadOnly Media As String = IO.Path.Combine(IO.Path.GetTempPath(), "evdetra-test-media")

    Shared Sub New()
        ' HOME is the runsettings' own folder: each run starts without settings or library.
        For Each Folder As String In {IO.Path.Combine(Home, ".config", "EvdeTra"), IO.Path.Combine(Home, "EvdeTra"), Media}
            If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        Next
        IO.Directory.CreateDirectory(Media)
    End Sub

    ''' <summary>Opens frmPlayer anew (its Load runs Main); a running one is closed first, its changes dropped.</summary>
    Public Shared Sub Start()
        If frmPlayerOBJ IsNot Nothing AndAlso Not frmPlayerOBJ.IsDisposed Then
            Project.FileChanged = False
            Project.NewRecordingAdded = False
            Close()
        End If
        ClosingApplicationFlag = False
        Dim f As New frmPlayer
        f.Show()
        ' Past the welcome timer, which opens Setup on the first run and starts the library scan.
        Pump(1.3)
    End Sub

    Public Shared Sub Close()
        frmPlayerOBJ.Close()
        Pump(0.2)
    End Sub

    Public Shared Sub Pump(ByVal Seconds As Double)
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < Until
    End Sub

    ''' <summary>A song made by ffmpeg from a lavfi source, with optional title and artist tags.</summary>
    Public Shared Function MakeSong(ByVal Name As String, ByVal Seconds As Double, Optional ByVal Source As String = "sine=frequency=440", Optional ByVal Title As String = "", Optional ByVal Artist As String = "", Optional ByVal Filter As String = "") As String
        Dim FilePath As String = IO.Path.Combine(Media, Name)
        Dim Args As String = "-v quiet -y -f lavfi -i " & Source & ":duration=" & Seconds & " -ar 44100 -ac 2"
        If Filter <> "" Then Args &= " -af """ & Filter & """"
        If Title <> "" Then Args &= " -metadata title=""" & Title & """ -metadata artist=""" & Artist & """"
        Dim p As Process = Process.Start(New ProcessStartInfo("ffmpeg", Args & " """ & FilePath & """") With {.UseShellExecute = False})
        p.WaitForExit()
        Return FilePath
    End Function

    ''' <summary>The file's 16-bit samples, decoded through the audio engine.</summary>
    Public Shared Function ReadSamples(ByVal FilePath As String) As Short()
        Dim h As Integer = BASS_StreamCreateFileEX(0, FilePath, 0, 0, BASS_STREAM_DECODE)
        Return ReadChannel(h, BASS_ChannelGetLength(h, 0))
    End Function

    Public Shared Function ReadChannel(ByVal Handle As Integer, ByVal Length As Integer) As Short()
        Dim p As IntPtr = Marshal.AllocHGlobal(Length)
        Dim n As Integer = BASS_ChannelGetData(Handle, p, Length)
        Dim s(Math.Max(n, 0) \ 2 - 1) As Short
        Marshal.Copy(p, s, 0, s.Length)
        Marshal.FreeHGlobal(p)
        Return s
    End Function

    ''' <summary>RMS of the samples from second From to second Till (stereo, 44100 Hz).</summary>
    Public Shared Function RMS(ByVal s() As Short, ByVal From As Double, ByVal Till As Double) As Double
        Dim Sum As Double = 0, Count As Integer = 0
        For i As Integer = CInt(From * 88200) To Math.Min(s.Length, CInt(Till * 88200)) - 1
            Sum += CDbl(s(i)) * s(i)
            Count += 1
        Next
        Return Math.Sqrt(Sum / Math.Max(Count, 1))
    End Function
End Class

''' <summary>Answers the next file dialog with a file name, as a user typing it and pressing Save (or the button named).</summary>
Public Class FileDialogAnswer
    Private WithEvents Clock As New Timer With {.Interval = 200}
    Private ReadOnly FileName, Press As String

    Public Sub New(ByVal wFileName As String, Optional ByVal wPress As String = "")
        FileName = wFileName
        Press = wPress
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each f As Form In Application.OpenForms
            Dim Controls As List(Of Control) = AllControls(f)
            Dim Name As ComboBox = Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
            Dim Save As Button = Controls.OfType(Of Button).FirstOrDefault(Function(b) If(Press = "", b.Text.Replace("&", "") = "Save" Or b.Text.Replace("&", "") = "Open", b.Text.Replace("&", "") = Press))
            If Name IsNot Nothing And Save IsNot Nothing Then
                Clock.Stop()
                Name.Text = FileName
                Save.PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    Friend Shared Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim List As New List(Of Control)
        For Each c As Control In Parent.Controls
            List.Add(c)
            List.AddRange(AllControls(c))
        Next
        Return List
    End Function
End Class

''' <summary>Presses Enter (or the button named) on the next message box.</summary>
Public Class MessageAnswer
    Private WithEvents Clock As New Timer With {.Interval = 300}
    Private ReadOnly Press As String
    Public Answered As Boolean

    Public Sub New(Optional ByVal wPress As String = "")
        Press = wPress
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" Then
                Clock.Stop()
                Answered = True
                If Press = "" Then f.AcceptButton.PerformClick() Else f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Press).PerformClick()
                Exit Sub
            End If
        Next
    End Sub
End Class

''' <summary>Answers the next folder dialog with a folder, as a user picking it and pressing OK.</summary>
Public Class FolderDialogAnswer
    Private WithEvents Clock As New Timer With {.Interval = 200}
    Private ReadOnly Dialog As FolderBrowserDialog
    Private ReadOnly Folder As String

    Public Sub New(ByVal wDialog As FolderBrowserDialog, ByVal wFolder As String)
        Dialog = wDialog
        Folder = wFolder
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso FileDialogAnswer.AllControls(f).OfType(Of TreeView).Any() Then
                Clock.Stop()
                Dialog.SelectedPath = Folder
                f.DialogResult = DialogResult.OK
                Exit Sub
            End If
        Next
    End Sub
End Class
