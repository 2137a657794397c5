' Stand-in for Microsoft.VisualBasic's ChDrive, which throws on Mono for any non-empty argument
' (there are no drive letters). It leaves the current folder as it is.
Public Module ChDriveStub
    Public Sub ChDrive(ByVal Drive As String)
    End Sub
End Module
