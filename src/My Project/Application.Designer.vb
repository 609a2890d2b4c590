Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The start menu is the main form. Closing it ends the program.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global._911TrainerMaint.Switch
        End Sub
    End Class
End Namespace
