''' <summary>
''' Groups a version string with checksum strings for a zip and an executable, all set by the
''' constructor.
''' </summary>
Public Class VersionData
    Public Property Version As String
    Public Property CheckSumZip As String
    Public Property CheckSumExe As String
    Public Sub New(ByVal Version As String, ByVal CheckSumZip As String, ByVal CheckSumExe As String)
        Me.Version = Version
        Me.CheckSumZip = CheckSumZip
        Me.CheckSumExe = CheckSumExe
    End Sub
End Class
