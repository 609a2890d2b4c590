''' <summary>
''' Acts as a launcher in which each button shows another form through its default instance: Excel,
''' Phones or TypesAndUnits. The first two route any exception to HandleError, tagged with EGO and
''' the handler name.
''' </summary>
Public Class Switch
    Private Const EGO As String = "Switch"
    Private Sub ExcelButton_Click(sender As Object, e As EventArgs) Handles ExcelButton.Click
        Try
            Excel.Show()
        Catch exp As Exception
            HandleError(exp, EGO, "ExcelButton_Click")
        End Try

    End Sub

    Private Sub phonesButton_Click(sender As Object, e As EventArgs) Handles phonesButton.Click
        Try
            Phones.Show()
        Catch exp As Exception
            HandleError(exp, EGO, "phonesButton_Click")
        End Try
    End Sub
    Private Sub callTypeButton_Click(sender As Object, e As EventArgs) Handles callTypeButton.Click
        TypesAndUnits.Show()
    End Sub
End Class
