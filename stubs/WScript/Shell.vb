' Stand-in for the Windows Script Host's WScript.Shell, with the members the launcher calls.
' A shortcut is saved as a small text file holding its target, working folder and window style.
Imports System.IO

Public Class Shell
    Public ReadOnly Property SpecialFolders(ByVal name As String) As String
        Get
            Return Directory.CreateDirectory(Environment.GetFolderPath(CType([Enum].Parse(GetType(Environment.SpecialFolder), name), Environment.SpecialFolder))).FullName
        End Get
    End Property

    Public Function CreateShortcut(ByVal path As String) As Shortcut
        Return New Shortcut(path)
    End Function

    Public Function ExpandEnvironmentStrings(ByVal text As String) As String
        Return Environment.ExpandEnvironmentVariables(text)
    End Function
End Class

Public Class Shortcut
    Private ReadOnly path As String
    Public Property TargetPath As String
    Public Property WorkingDirectory As String
    Public Property WindowStyle As Integer

    Friend Sub New(ByVal path As String)
        Me.path = path
    End Sub

    Public Sub Save()
        File.WriteAllLines(path, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory, "WindowStyle=" & WindowStyle})
    End Sub
End Class
