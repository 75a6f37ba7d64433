' Lets the user move the data folder to a new location, and restarts the program elevated to
' repair permissions. A path change stops matching running processes and requires an existing,
' empty target folder. It then moves the contents if both paths share a drive letter and copies
' them otherwise, putting items back on failure. Finally it stores the new path in Important.dat
' under InstallDir, grants access and deletes the old folder. While the work runs, the form hides
' behind the Loading form, and each path that hid it closes Loading and shows it again.
Imports System.IO
Public Class Config
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Although named btnPlay, this handles btnChangePath.
    ''' </summary>
    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnChangePath.Click
        Dim Folderresult As DialogResult = Me.FolderBrowserDialog.ShowDialog

        If Folderresult = System.Windows.Forms.DialogResult.OK Then
            ' Processes are stopped first because files they hold open would make the move or copy
            ' below fail.
            CheckIfRunningAndKill()
            ' The appended backslash makes the stored CPath end with a separator, which WriteLog
            ' relies on when it appends the log file name.
            Dim fullpath As String = FolderBrowserDialog.SelectedPath & "\"
            If Not Directory.Exists(fullpath) Then
                MessageBox.Show("Directory must exist!")
                Exit Sub
            End If

            Me.Visible = False
            CenterFormShow(Me, Loading)
            ' DoEvents lets the Loading form paint before the blocking file work starts.
            System.Windows.Forms.Application.DoEvents()

            ' Files and subfolders both count, so only an empty folder is accepted.
            If Directory.GetFileSystemEntries(fullpath).Length > 0 Then
                MessageBox.Show("The selected directory MUST be empty!")
                Loading.Close()
                Me.Visible = True
                Exit Sub
            End If

            Dim base As String = CPath
            ' Only the first character, the drive letter, is compared, ignoring case: C:\a\
            ' against c:\b\ takes the move branch, while D:\b\ takes the copy branch.
            If fullpath.Substring(0, 1).ToLower = CPath.Substring(0, 1).ToLower Then
                Try
                    MoveAllItems(CPath, fullpath)
                Catch ex As Exception
                    ' The rollback returns items already moved and removes the new folder. Its own
                    ' errors are ignored so that the message and log still happen, and the log
                    ' goes to the unchanged old CPath.
                    Try
                        MoveAllItems(fullpath, CPath)
                        Directory.Delete(fullpath, True)
                    Catch
                    End Try
                    MessageBox.Show("Could not copy directory over! Make sure you do not have any files open!")
                    WriteLog("Could not copy directory over.", ex)
                    Loading.Close()
                    Me.Visible = True
                    Exit Sub
                End Try
            Else
                Try
                    CopyAllItems(CPath, fullpath)
                Catch ex As Exception
                    Try
                        CopyAllItems(fullpath, CPath)
                        Directory.Delete(fullpath, True)
                    Catch
                    End Try
                    MessageBox.Show("Could not copy directory over! Make sure you do not have any files open!")
                    WriteLog("Could not copy directory over.", ex)
                    Loading.Close()
                    Me.Visible = True
                    Exit Sub
                End Try
            End If

            ' CPath and the stored setting change only after the transfer has fully succeeded.
            CPath = fullpath
            DBWrite(InstallDir & "Important.dat", "Path", "Dir", fullpath)

            GrantAccess(CPath)

            FolderBrowserDialog.SelectedPath = CPath

            ' base was captured before CPath changed, so it still names the old folder, which is
            ' removed with everything left in it.
            Try
                Directory.Delete(base, True)
            Catch
                MessageBox.Show("Could not delete old directory! You will have to do this manually! Old folder is located at: " & base)
            End Try

            Loading.Close()
            Me.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Restarts this executable elevated through the runas verb with the fixperm argument and waits
    ''' for it. A declined prompt or failed start is swallowed, and the form is restored either way.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Visible = False
        CenterFormShow(Me, Loading)
        Try
            Dim proc As Process = Process.Start(New ProcessStartInfo() With {
                .UseShellExecute = True,
                .FileName = Application.ExecutablePath,
                .Arguments = "fixperm",
                .WindowStyle = ProcessWindowStyle.Hidden,
                .Verb = "runas"
                })
            proc.WaitForExit()
        Catch
        End Try


        Loading.Close()
        Me.Visible = True
        MessageBox.Show(Me, "If you require an update, please try restarting the Launcher now!")
    End Sub
    Private Const BCM_SETSHIELD As UInteger = &H160C
    <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Asks Button1 to draw the elevation shield, matching the runas launch it triggers; any
    ''' failure is ignored.
    ''' </summary>
    Private Sub Config_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FolderBrowserDialog.SelectedPath = CPath
        Try
            SendMessage(Button1.Handle, BCM_SETSHIELD, 0, New IntPtr(1))
        Catch
        End Try
    End Sub
End Class
