''' <summary>
''' Holds one library entry's path and tag text; the library class never fills or saves Genre.
''' </summary>
Public Class AudioLibraryFileHolder
    Public FilePath As String
    Public Title As String
    Public Artist As String
    Public Album As String
    Public Genre As String
    Public Year As String
    Public Comment As String
    Public TrackNumber As String
    Public Composer As String
    Public Copyright As String
    Public DefaultProjectName As String
End Class
