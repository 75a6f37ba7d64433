Imports System.IO
Imports System.Net

''' <summary>
''' Test helpers: folders of their own, the update server stand-in, and the launcher started as the
''' program starts it, in this process or as a process of its own.
''' </summary>
Module Harness
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../"))
    Public ReadOnly InstallDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Ember Online - InstallDir/"
    ' Points inside the main window's buttons as Mono lays them out, and a proxy nothing answers.
    Public Const LaunchGame As String = "90 185", ExitButton As String = "290 185", NoServer As String = "http://127.0.0.1:9"

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Until disposed, answers each dialog other than the forms given (a message box, the folder
    ''' dialog) with its accept button, and adds its caption to messages.
    ''' </summary>
    Function AnswerDialogs(ByVal messages As List(Of String), ByVal ParamArray own As Form()) As Timer
        Dim watcher As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler watcher.Tick, Sub()
                                     For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) Not own.Contains(f) AndAlso f.AcceptButton IsNot Nothing).ToList()
                                         messages?.Add(box.Text)
                                         CType(box.AcceptButton, Button).PerformClick()
                                     Next
                                 End Sub
        Return watcher
    End Function

    ''' <summary>
    ''' Shows the main window with the update server reached through proxy, and pumps messages
    ''' until the update check ends, answering dialogs as AnswerDialogs does.
    ''' </summary>
    Function ShowLauncher(ByVal proxy As String, Optional ByVal messages As List(Of String) = Nothing) As AutoUpdate
        WebRequest.DefaultWebProxy = New WebProxy(proxy)
        Dim window As AutoUpdate = Global.Launcher.My.MyProject.Forms.AutoUpdate
        Using AnswerDialogs(messages, window)
            window.Show()
            Dim deadline As Date = Now.AddSeconds(60)
            Do Until window.Button1.Enabled OrElse Now > deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Using
        Return window
    End Function

    ''' <summary>
    ''' Runs Launcher.exe under mono with the update server reached through proxy, clicking the
    ''' point given of its window (LaunchGame or ExitButton) until it ends, and returns what it and
    ''' the game print.
    ''' </summary>
    Function RunLauncher(ByVal proxy As String, Optional ByVal click As String = Nothing) As String
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Launcher.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("http_proxy") = proxy
        Using launcher As Process = Process.Start(start)
            Dim output As Task(Of String) = launcher.StandardOutput.ReadToEndAsync()
            Dim deadline As Date = Now.AddSeconds(60)
            Do Until launcher.WaitForExit(500) OrElse Now > deadline
                If click IsNot Nothing Then Process.Start("xdotool", "search --onlyvisible --name ""^Ember Online - Launcher$"" mousemove --window %1 " & click & " click 1").WaitForExit()
            Loop
            Dim ended As Boolean = launcher.HasExited
            If Not ended Then launcher.Kill() : launcher.WaitForExit()
            Assert.True(ended, "the launcher did not end")
            Return output.Result
        End Using
    End Function
End Module

''' <summary>
''' A game folder of its own, named in Important.dat until disposed.
''' </summary>
Class GameFolder
    Implements IDisposable
    Public ReadOnly Folder As String = NewFolder()
    Public ReadOnly Important As String = InstallDir & "Important.dat"
    Private ReadOnly saved As Byte()

    Sub New()
        Directory.CreateDirectory(InstallDir)
        saved = If(File.Exists(Important), File.ReadAllBytes(Important), Nothing)
        File.WriteAllText(Important, "[Path]" & vbCrLf & "Dir=" & Folder & vbCrLf)
    End Sub

    ''' <summary>
    ''' Puts the game stand-in built at version in the folder, as if installed before.
    ''' </summary>
    Sub Install(ByVal version As String)
        File.Copy(Root & "stubs/Game/bin/" & version & "/Ember Online.exe", Path.Combine(Folder, "Ember Online.exe"))
    End Sub

    Function Log() As String
        Return File.ReadAllText(Path.Combine(Folder, "Launcher.log"))
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        If saved Is Nothing Then File.Delete(Important) Else File.WriteAllBytes(Important, saved)
    End Sub
End Class

''' <summary>
''' The update server stand-in serving a copy of the data that stubs/server/make_data.py makes,
''' until disposed. Requests holds the address of each request.
''' </summary>
Class UpdateServer
    Implements IDisposable
    Public ReadOnly Folder As String = NewFolder() & "/autoUpdate/"
    Public ReadOnly Requests As New List(Of String)
    Public ReadOnly Proxy As String
    Private ReadOnly server As Process

    Sub New()
        Dim data As String = Root & "stubs/server/data/autoUpdate/"
        For Each file As String In Directory.GetFiles(data, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.GetDirectoryName(Folder & file.Substring(data.Length)))
            IO.File.Copy(file, Folder & file.Substring(data.Length))
        Next
        server = Process.Start(New ProcessStartInfo("python3", """" & Root & "stubs/server/server.py"" """ & Folder & "..""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim port As New TaskCompletionSource(Of String)
        AddHandler server.OutputDataReceived, Sub(sender, e)
                                                  If e.Data Is Nothing OrElse port.TrySetResult(e.Data) Then Return
                                                  SyncLock Requests
                                                      Requests.Add(e.Data)
                                                  End SyncLock
                                              End Sub
        server.BeginOutputReadLine()
        Proxy = "http://127.0.0.1:" & port.Task.Result
    End Sub

    Property VersionList As String()
        Get
            Return File.ReadAllText(Folder & "eo.version").Split({vbCrLf}, StringSplitOptions.None)
        End Get
        Set(ByVal lines As String())
            File.WriteAllText(Folder & "eo.version", String.Join(vbCrLf, lines))
        End Set
    End Property

    ''' <summary>
    ''' Sets one field of one line of eo.version (version, MD5 of the package, MD5 of the exe).
    ''' </summary>
    Sub Edit(ByVal line As Integer, ByVal field As Integer, ByVal value As String)
        Dim lines As String() = VersionList
        Dim fields As String() = lines(line).Split("|"c)
        fields(field) = value
        lines(line) = String.Join("|", fields)
        VersionList = lines
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        ' Waits until the output reader has ended too: on Mono, a reader still running after Dispose
        ' can read from whatever file next takes its descriptor, and a File.Copy of it never ends.
        server.WaitForExit()
        server.Dispose()
    End Sub
End Class
