Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' A folder given as the first argument becomes DefaultPath, where every screen looks for
        ''' its files. Without one, DefaultPath keeps its built-in value.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            If e.CommandLine.Count > 0 Then DefaultPath = e.CommandLine(0)
        End Sub
    End Class
End Namespace
