' At startup, registers a handler that answers failed assembly loads for two named libraries with
' bytes held in the application's resources.
Namespace My
    Partial Class MyApplication
        Private Sub AppStart(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveAssemblies
        End Sub
        Private Function ResolveAssemblies(ByVal sender As Object, ByVal e As ResolveEventArgs) As System.Reflection.Assembly
            ' Only the simple name is compared below, so any requested version, culture or key is
            ' accepted.
            Dim assemblyName As System.Reflection.AssemblyName = New System.Reflection.AssemblyName(e.Name)

            If (assemblyName.Name = "CircularProgressBar") Then
                Return System.Reflection.Assembly.Load(My.Resources.CircularProgressBar)
            ElseIf (assemblyName.Name = "DotNetZip") Then
                Return System.Reflection.Assembly.Load(My.Resources.Ionic_Zip)
            Else
                ' Returning Nothing leaves other names to normal resolution failure.
                Return Nothing
            End If
        End Function
    End Class
End Namespace
