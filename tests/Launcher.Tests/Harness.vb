Imports System.IO
Imports System.Net

''' <summary>
''' Test helpers: a folder of its own for each test, and the main window shown as the program shows it.
''' </summary>
Module Harness
    Public ReadOnly InstallDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Ember Online - InstallDir/"

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Shows the main window with Important.dat naming gameFolder and the update server reached
    ''' through proxy, and pumps messages until the update check ends. A message box is answered
    ''' with OK and its caption added to messages.
    ''' </summary>
    Function ShowLauncher(ByVal gameFolder As String, ByVal proxy As String, Optional ByVal messages As List(Of String) = Nothing) As AutoUpdate
        Dim important As String = InstallDir & "Important.dat"
        Directory.CreateDirectory(InstallDir)
        Dim saved As Byte() = If(File.Exists(important), File.ReadAllBytes(important), Nothing)
        DBWrite(important, "Path", "Dir", gameFolder)
        WebRequest.DefaultWebProxy = New WebProxy(proxy)
        Dim window As AutoUpdate = Global.Launcher.My.MyProject.Forms.AutoUpdate
        Using watcher As New Timer With {.Interval = 500, .Enabled = True}
            AddHandler watcher.Tick, Sub()
                                         For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot window).ToList()
                                             messages?.Add(box.Text)
                                             CType(box.AcceptButton, Button).PerformClick()
                                         Next
                                     End Sub
            window.Show()
            Dim deadline As Date = Now.AddSeconds(60)
            Do Until window.Button1.Enabled OrElse Now > deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Using
        If saved Is Nothing Then File.Delete(important) Else File.WriteAllBytes(important, saved)
        Return window
    End Function
End Module
