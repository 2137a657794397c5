' Reads the text tags of one audio file into read-only fields when the object is built. The
' constructor sets the current drive and folder to the configured library path, opens the file as
' a BASS decode stream, fills each field through GetTag, then frees the stream. All of this runs
' under one shared lock, so two constructors never overlap. If the file cannot be opened, every
' field keeps its default.
Option Strict On
Option Explicit On


Imports System.Runtime.CompilerServices

Public Class TagReaderClass


    Public ReadOnly Title As String = "Unknown"
    Public ReadOnly Artist As String = "Unknown"
    Public ReadOnly Album As String = ""
    Public ReadOnly Genre As String = ""
    Public ReadOnly Year As String = ""
    Public ReadOnly Comment As String = ""
    Public ReadOnly TrackNumber As String = ""
    Public ReadOnly Composer As String = ""
    Public ReadOnly Copyright As String = ""
    ''' <summary>
    ''' Valid only inside the constructor; a stream that was opened is freed before the constructor
    ''' returns.
    ''' </summary>
    Private wStream As Integer


    Public Shared ThreadLock As New Object

    Public Sub New(ByVal FilePath As String)
        SyncLock ThreadLock
            ChDrive(UTIL_GetAbsolutePath(My.Settings.DllPath))
            ChDir(UTIL_GetAbsolutePath(My.Settings.DllPath))

            Me.wStream = BASS_StreamCreateFileEX(0, FilePath, 0, 0, BASS_STREAM_DECODE)
            If Me.wStream <> 0 Then
                Me.Title = Me.GetTag("%IFV2(%TITL,%TITL,-)")
                ' Blank or space-only results are replaced as well, so Title is never empty after
                ' a successful open.
                If Trim(Me.Title) = "" Then
                    Me.Title = "-"
                End If
                Me.Artist = Me.GetTag("%IFV2(%ARTI,%ARTI,No artist)")
                If Trim(Me.Artist) = "" Then
                    Me.Artist = "No artist"
                End If
                Me.Album = Me.GetTag("%ALBM")
                Me.Genre = Me.GetTag("%GNRE")
                Me.Year = Me.GetTag("%YEAR")
                Me.Comment = Me.GetTag("%CMNT")
                Me.TrackNumber = Me.GetTag("%TRCK")
                Me.Composer = Me.GetTag("%COMP")
                Me.Copyright = Me.GetTag("%COPY")

                ChDrive(UTIL_GetAbsolutePath(My.Settings.DllPath))
                ChDir(UTIL_GetAbsolutePath(My.Settings.DllPath))
                BASS_StreamFree(wStream)
            End If
        End SyncLock
    End Sub

    Private Function GetTag(ByVal Tag As String) As String
        ' A zero pointer gives an empty string, so a missing tag becomes "".
        Dim wPtr As IntPtr = TAGS_Read(Me.wStream, Tag)
        If wPtr <> IntPtr.Zero Then
            Return Runtime.InteropServices.Marshal.PtrToStringAnsi(wPtr)
        End If

        Return ""
    End Function


End Class
