''' <summary>
''' Holds a public structure pairing an audio file's path with its string tag fields.
''' </summary>
Public Module AudioLibraryModule

    Public Structure AudioLibraryFile_Struct
        Public FilePath As String
        Public Title As String
        Public Artist As String
        Public Album As String
        Public Genre As String
        ''' <summary>
        ''' Year and TrackNumber are plain strings, so nothing here parses or range-checks them.
        ''' </summary>
        Public Year As String
        Public Comment As String
        Public TrackNumber As String
        Public Composer As String
        Public Copyright As String

        Public DefaultProjectName As String

    End Structure


End Module
