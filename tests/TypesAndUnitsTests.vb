''' <summary>
''' Tests the call types and units screen, which reads 911Trainer.ini from the data folder into two
''' grids and writes it back. Ini is one string split on "|" into lines. It numbers call types 1 and
''' 5, leaving a gap, and places other keys and sections around them that a save must keep. Each
''' test opens the screen on that file, then imports, exports or saves, and compares grid rows,
''' workbook rows or file lines.
''' </summary>
Public Class TypesAndUnitsTests
    Private Const Ini As String = "[General]|Name=Test|[IncidentCardConfiguration]|CallType1Code=1010|CallType1Priority=1|CallType1Description=Fire|" &
        "CallType5Code=2020|CallType5Priority=2|CallType5Description=Medical|Unit1Name=Engine 1|Unit2Name=Medic 2|Other=keep|[HostNameConfiguration]|Host=here"

    ''' <summary>The call types screen, loaded from the data folder's 911Trainer.ini.</summary>
    Private Shared Function TypesScreen() As Form
        File.WriteAllLines(NewDataFolder() & "911Trainer.ini", Ini.Split("|"c))
        Return OpenScreen("callTypeButton", "TypesAndUnits")
    End Function

    ''' <summary>
    ''' GridRows reads each grid's bound DataTable, so a call type shows as
    ''' Code|Priority|Description and a unit as its name alone.
    ''' </summary>
    Private Shared Sub AssertGrids(screen As Form, types As String(), units As String())
        Assert.Equal(types, GridRows(Ctl(Of DataGridView)(screen, "grdCallType")))
        Assert.Equal(units, GridRows(Ctl(Of DataGridView)(screen, "grdUnit")))
    End Sub

    <Fact>
    Public Sub SaveWritesTheSectionRenumberedAndKeepsABackup()
        Dim screen As Form = TypesScreen()
        AssertGrids(screen, {"1010|1|Fire", "2020|2|Medical"}, {"Engine 1", "Medic 2"})
        Click(screen, "saveButton", "The data has been saved.")
        Dim folder As String = Utility.DefaultPath
        ' Types 1 and 5 become 01 and 02, and units also take two digits. Other=keep and the
        ' sections before and after stay where they were.
        Assert.Equal(("[General]|Name=Test|[IncidentCardConfiguration]|CallType01Code=1010|CallType01Priority=1|CallType01Description=Fire|" &
                      "CallType02Code=2020|CallType02Priority=2|CallType02Description=Medical|Unit01Name=Engine 1|Unit02Name=Medic 2|Other=keep|" &
                      "[HostNameConfiguration]|Host=here").Split("|"c), File.ReadAllLines(folder & "911Trainer.ini"))
        ' Exactly one backup is made. Its name is twelve digits followed by Backup.ini, and it
        ' holds the file as it was before the save.
        Dim backup As String = Assert.Single(Directory.GetFiles(folder, "*Backup.ini"))
        Assert.Matches("^\d{12}Backup\.ini$", Path.GetFileName(backup))
        Assert.Equal(Ini.Split("|"c), File.ReadAllLines(backup))
    End Sub

    <Fact>
    Public Sub BrowsingLoadsASecondIni()
        Dim screen As Form = TypesScreen()
        Dim second As String = Utility.DefaultPath & "second.ini"
        File.WriteAllLines(second, {"[IncidentCardConfiguration]", "CallType1Code=3030", "CallType1Priority=3", "CallType1Description=Theft",
                                    "CallType2Code=4040", "CallType2Priority=4", "Unit1Name=Car 9"})
        ClickChoosing(screen, "browseButton", second)
        ' CallType2 has no description line, so its row ends empty. The second file replaces both
        ' grids, dropping Engine 1 and Medic 2.
        AssertGrids(screen, {"3030|3|Theft", "4040|4|"}, {"Car 9"})
    End Sub

    <Fact>
    Public Sub ImportBothReadsTheTwoSheets()
        Dim screen As Form = TypesScreen()
        Dim book As String = Utility.DefaultPath & "types.xls"
        ' Rows of empty strings sit in both sheets. The expected grids show they are skipped,
        ' while Car 10 below one is still read.
        MakeWorkbook(book, "CallType", {({"Code", "Priority", "Description"}), ({3030, 3, "Theft"}), ({"", "", ""})},
                     "UnitName", {({"UnitName"}), ({"Car 9"}), ({""}), ({"Car 10"})})
        ClickChoosing(screen, "importButton", book, "The data has been imported.  Make any changes you like and choose the save button.")
        AssertGrids(screen, {"3030|3|Theft"}, {"Car 9", "Car 10"})
    End Sub

    <Fact>
    Public Sub ImportTypesAndUnitsEachFromASheetWithoutHeaderRow()
        Dim screen As Form = TypesScreen()
        Dim book As String = Utility.DefaultPath & "types.xlsx"
        MakeWorkbook(book, "CallType", {({3030, 3, "Theft"}), ({4040, 4, "Flood"})}, "UnitName", {({"Car 9"}), ({"Car 10"})})
        Const Done As String = "The data has been imported.  Make any changes you like and choose the save button."
        ' With no header row, the first row counts as data, so both 3030 and 4040 arrive. This
        ' button leaves the units grid as it was.
        ClickChoosing(screen, "ImpotTypesButton", book, Done)
        AssertGrids(screen, {"3030|3|Theft", "4040|4|Flood"}, {"Engine 1", "Medic 2"})
        ClickChoosing(screen, "ImportUnitsButton", book, Done)
        AssertGrids(screen, {"3030|3|Theft", "4040|4|Flood"}, {"Car 9", "Car 10"})
    End Sub

    <Fact>
    Public Sub ExportWritesBothSheets()
        Dim screen As Form = TypesScreen()
        Dim book As String = Utility.DefaultPath & "out.xls"
        ClickChoosing(screen, "ExportButton", book, "Data has been exported to two worksheets in " & book)
        Assert.Equal({"Code|Priority|Description", "1010|1|Fire", "2020|2|Medical"}, ReadWorkbook(book, "CallType"))
        Assert.Equal({"UnitName", "Engine 1", "Medic 2"}, ReadWorkbook(book, "UnitName"))
    End Sub

    <Fact>
    Public Sub TemplateIsWrittenToTheDataFolder()
        Dim screen As Form = TypesScreen()
        Dim template As String = Utility.DefaultPath & "TypesAndUnitsTemplate.xls"
        Click(screen, "TemplateButton", template & " has been created.")
        ' The template comes from fixed samples, not from the grids: its priorities are 0, while
        ' the loaded Fire row has priority 1.
        Assert.Equal({"Code|Priority|Description", "1010|0|Call type one description.", "1011|0|Call type two description."}, ReadWorkbook(template, "CallType"))
        Assert.Equal({"UnitName", "Unit name 1", "Unit name 2", "Unit name 3", "Unit name 4"}, ReadWorkbook(template, "UnitName"))
    End Sub
End Class
