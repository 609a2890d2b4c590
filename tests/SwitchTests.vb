Imports Microsoft.VisualBasic.ApplicationServices

Public Class SwitchTests
    ''' <summary>Runs the program's own MyApplication, as its Main does, with a folder argument.</summary>
    <Fact>
    Public Sub StartOpensTheMenuOnTheFolderGiven()
        Dim folder As String = NewDataFolder()
        ' DefaultPath is set to another value first, so the folder seen later can only have come
        ' from the startup argument.
        Utility.DefaultPath = "unset"
        CloseForms()
        ' MyApplication is Friend, so it is created through reflection with nonPublic set to True.
        Dim program As WindowsFormsApplicationBase = CType(Activator.CreateInstance(
            GetType(Switch).Assembly.GetType("_911TrainerMaint.My.MyApplication"), True), WindowsFormsApplicationBase)
        Dim seen As String = ""
        Dim look As New Timer With {.Interval = 200}
        AddHandler look.Tick,
            Sub()
                ' Stopping first keeps the tick from running twice. Run does not return while the
                ' menu is open, so the menu is read here and then closed.
                look.Stop()
                Dim menu As Form = Application.OpenForms("Switch")
                seen = Utility.DefaultPath & " " & menu.Text
                menu.Close()
            End Sub
        look.Start()
        program.Run({folder})
        Assert.Equal(folder & " Simulator Database Manager", seen)
    End Sub

    ''' <summary>No screen shows a message on opening, so each found its file in the data folder.</summary>
    <Fact>
    Public Sub EachButtonOpensItsScreen()
        Dim folder As String = NewDataFolder()
        MakeDatabase(folder)
        ' A zero-byte workbook and an ini holding only its section header are enough, since
        ' OpenScreen expects no message from any screen.
        File.WriteAllText(folder & "ALITable.xls", "")
        File.WriteAllText(folder & "911Trainer.ini", "[IncidentCardConfiguration]" & vbCrLf)
        For Each pair As String() In {({"ExcelButton", "Excel"}), ({"phonesButton", "Phones"}), ({"callTypeButton", "TypesAndUnits"})}
            Assert.True(OpenScreen(pair(0), pair(1)).Visible)
        Next
    End Sub
End Class
