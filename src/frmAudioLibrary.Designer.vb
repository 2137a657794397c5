<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAudioLibrary
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnTitle = New System.Windows.Forms.ColumnHeader
        Me.ColumnArtist = New System.Windows.Forms.ColumnHeader
        Me.ColumnAlbum = New System.Windows.Forms.ColumnHeader
        Me.ColumnYear = New System.Windows.Forms.ColumnHeader
        Me.ColumnFile = New System.Windows.Forms.ColumnHeader
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnTitle, Me.ColumnArtist, Me.ColumnAlbum, Me.ColumnYear, Me.ColumnFile})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ColumnTitle.Text = "Title"
        Me.ColumnTitle.Width = 160
        Me.ColumnArtist.Text = "Artist"
        Me.ColumnArtist.Width = 120
        Me.ColumnAlbum.Text = "Album"
        Me.ColumnAlbum.Width = 120
        Me.ColumnYear.Text = "Year"
        Me.ColumnYear.Width = 50
        Me.ColumnFile.Text = "File"
        Me.ColumnFile.Width = 250
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Visible = False
        '
        'frmAudioLibrary
        '
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Name = "frmAudioLibrary"
        Me.ShowInTaskbar = False
        Me.Text = "Music library"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnArtist As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnAlbum As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnYear As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
