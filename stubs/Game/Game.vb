' Stand-in for the game the launcher installs and starts: it prints one line with its version.
Module Game
    Sub Main()
        Console.WriteLine("Ember Online " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & " started")
    End Sub
End Module
