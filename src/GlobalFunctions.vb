' Shared helpers for the forms: moving and copying folders, logging to Launcher.log under CPath,
' granting folder access, centring a child form, killing processes by name, and INI-style settings
' through the Windows private profile API. CPath and InstallDir are module-level state that other
' code sets and these helpers read. DBWrite and DBRead take the same lock, so profile calls from
' different threads do not interleave.
Imports System.IO
Imports System.Security.AccessControl
Imports System.Text

Module GlobalFunctions
    ''' <summary>
    ''' CPath is expected to end with a separator, since file names are concatenated onto it
    ''' directly.
    ''' </summary>
    Public CPath, InstallDir As String
    Public p() As Process
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Int32, ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' Uses the same entry point as WritePrivateProfileString, but with integer parameters so zeros
    ''' can be passed as null. With all of them null, Windows flushes its cached copy of the file.
    ''' </summary>
    Private Declare Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As Int32, ByVal lpKeyName As Int32, ByVal lpString As Int32, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Moves only the top-level files and folders of fromPath, each folder with its whole subtree,
    ''' so fromPath itself stays in place and ends up empty if every move works. Directory moves
    ''' need source and target on one volume, which matches Config calling this only when the drive
    ''' letters agree.
    ''' </summary>
    Public Sub MoveAllItems(ByVal fromPath As String, ByVal toPath As String)
        Dim folder As New IO.DirectoryInfo(toPath)
        If Not folder.Exists Then folder.Create()

        Dim dir As New IO.DirectoryInfo(fromPath)

        ' An exception stops the loops midway, leaving items split between both folders; the
        ' caller handles the rollback.
        For Each fi As IO.FileInfo In dir.GetFiles
            fi.MoveTo(IO.Path.Combine(toPath, fi.Name))
        Next

        For Each di As IO.DirectoryInfo In dir.GetDirectories
            di.MoveTo(IO.Path.Combine(toPath, di.Name))
        Next
    End Sub

    ''' <summary>
    ''' Creates the whole folder tree first, then copies each file and overwrites existing ones,
    ''' leaving fromPath untouched. Target paths come from replacing fromPath inside each path, so
    ''' C:\old\x\a.txt becomes D:\new\x\a.txt.
    ''' </summary>
    Public Sub CopyAllItems(fromPath As String, toPath As String)
        For Each dirPath As String In Directory.GetDirectories(fromPath, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(dirPath.Replace(fromPath, toPath))
        Next

        For Each newPath As String In Directory.GetFiles(fromPath, "*.*", SearchOption.AllDirectories)
            File.Copy(newPath, newPath.Replace(fromPath, toPath), True)
        Next
    End Sub

    ''' <summary>
    ''' Appends one line per call as day-month hour:minute with no zero-padding, so minute 7 prints
    ''' as 7. When an exception is given, its full ToString text follows the message.
    ''' </summary>
    Public Sub WriteLog(ByVal Message As String, Optional ByVal ErrorEX As System.Exception = Nothing)
        Dim CurrentDate As DateTime = DateTime.Now
        Using Writer As New StreamWriter(GlobalFunctions.CPath & "Launcher.log", True)
            If ErrorEX Is Nothing Then
                Writer.WriteLine(CurrentDate.Day & "-" & CurrentDate.Month & " " & CurrentDate.Hour & ":" & CurrentDate.Minute & " - " & Message)
            Else
                Writer.WriteLine(CurrentDate.Day & "-" & CurrentDate.Month & " " & CurrentDate.Hour & ":" & CurrentDate.Minute & " - " & Message & " --- " & ErrorEX.ToString)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Overload for zip error events; it always appends the event args' ToString text after the
    ''' message.
    ''' </summary>
    Public Sub WriteLog(ByVal Message As String, ByVal ErrorEX As Ionic.Zip.ZipErrorEventArgs)
        Dim CurrentDate As DateTime = DateTime.Now
        Using Writer As New StreamWriter(GlobalFunctions.CPath & "Launcher.log", True)
            Writer.WriteLine(CurrentDate.Day & "-" & CurrentDate.Month & " " & CurrentDate.Hour & ":" & CurrentDate.Minute & " - " & Message & " --- " & ErrorEX.ToString)
        End Using
    End Sub

    ''' <summary>
    ''' GetAccessControl returns the folder's current rules, and the new rule is added to them
    ''' rather than replacing them.
    ''' </summary>
    Public Sub GrantAccess(ByVal fullPath As String)
        Try
            Dim dInfo As New DirectoryInfo(fullPath)
            Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()
            ' This gives built-in Users full control, inherited by every file and folder below.
            ' Any failure is swallowed.
            dSecurity.AddAccessRule(
                New FileSystemAccessRule(New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing),
                FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
            ' Nothing changes on disk until the modified security is written back here.
            dInfo.SetAccessControl(dSecurity)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Centres Child over Parent and shows it owned by Parent: a 400x300 parent at (100,100) with a
    ''' 200x100 child gives left 100+(400-200)\2=200 and top 100+(300-100)\2=200. Nothing is shown
    ''' when Parent is minimised or maximised.
    ''' </summary>
    Public Sub CenterFormShow(ByVal Parent As System.Windows.Forms.Form, ByVal Child As System.Windows.Forms.Form)
        If Parent.WindowState = FormWindowState.Normal Then
            Dim top As Integer = Parent.Top + (Parent.Height - Child.Height) \ 2
            Dim left As Integer = Parent.Left + (Parent.Width - Child.Width) \ 2
            Child.Left = left
            Child.Top = top
            ' Hiding first lets Show(Parent) succeed when Child is already visible, where it would
            ' otherwise throw.
            Child.Visible = False
            Child.Show(Parent)
        End If
    End Sub
    ''' <summary>
    ''' Config calls this before touching the data folder.
    ''' </summary>
    Public Sub CheckIfRunningAndKill()
        Try
            ' Every matching process is killed and waited for until it has exited, and failures are
            ' ignored.
            Dim procList = Process.GetProcesses().Where(Function(proc) proc.ProcessName = "Ember Online")
            For Each target As Process In procList
                target.Kill()
                target.WaitForExit()
            Next
        Catch
        End Try
    End Sub
#Region "DBFunctions"
    ''' <summary>
    ''' A single lock shared by DBWrite and DBRead.
    ''' </summary>
    Private ReadOnly DBLock As New Object
    Public Sub DBWrite(ByVal PathToFile As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        ' With On Error Resume Next, a failing profile call is skipped silently and the method
        ' still returns.
        On Error Resume Next
        SyncLock DBLock
            WritePrivateProfileString(Section, Key, Value, PathToFile)
            FlushPrivateProfileString(0, 0, 0, PathToFile)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Returns the stored value, or Defaulted when the file, section or key is missing. The buffer
    ''' takes up to 20000 characters, and N is the count copied without the terminator, so Left$
    ''' trims to exactly that.
    ''' </summary>
    Public Function DBRead(ByVal PathToFile As String, ByVal Section As String, ByVal Key As String, ByVal Defaulted As String) As String
        On Error Resume Next
        SyncLock DBLock
            Dim S As String = ""
            Dim N As Int32
            Dim SBuffer As New System.Text.StringBuilder(20000)

            N = GetPrivateProfileString(Section, Key, Defaulted, SBuffer, SBuffer.Capacity, PathToFile)
            If N > 0 Then S = Left$(SBuffer.ToString, N)
            ' An empty stored value also yields Defaulted, so callers cannot tell empty from
            ' missing.
            If Len(S) = 0 Then S = Defaulted

            Return S
        End SyncLock
    End Function
#End Region
End Module
