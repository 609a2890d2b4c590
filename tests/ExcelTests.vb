''' <summary>
''' Tests the Excel screen's import, export and template buttons, each in a fresh data folder.
''' ExcelScreen builds ali.mdb with rows 7 and 40 and an ALITable.xls whose ALItable sheet holds
''' Header and the rows a test passes, then opens the screen from the start menu. Each test clicks a
''' button, then checks the message boxes shown and the database or workbook rows read back as
''' pipe-joined strings.
''' </summary>
Public Class ExcelTests
    Private Shared ReadOnly Header As Object() = {"AliNo", "PhoneNo", "Name", "Address", "Town", "ZipCode", "PhoneClass", "Latitude", "Longitude"}

    ''' <summary>
    ''' The nine values follow Header's order, and latitude and longitude go in as text, so only the
    ''' number, phone and name vary between rows.
    ''' </summary>
    Private Shared Function Row(aliNo As Integer, phone As String, name As String) As Object()
        Return {aliNo, phone, name, name & " Street", "Town", "01000", "RES", "40.5", "-70.5"}
    End Function

    ''' <summary>A data folder with ali.mdb holding rows 7 and 40, and ALITable.xls holding sheet.</summary>
    Private Shared Function ExcelScreen(ParamArray sheet As Object()()) As Form
        Dim folder As String = NewDataFolder()
        MakeDatabase(folder, Row(7, "5550001", "Ann"), Row(40, "5550002", "Bob"))
        ' Header is put first, so every sheet built here has its column names in the first row,
        ' and with no rows passed it holds the header alone.
        MakeWorkbook(folder & "ALITable.xls", "ALItable", {Header}.Concat(sheet).ToArray())
        Return OpenScreen("ExcelButton", "Excel")
    End Function

    <Fact>
    Public Sub ImportReplacesTheTableNumberingRowsInSheetOrder()
        ' The middle row has AliNo 0, no phone and only five cells, and the expected table drops
        ' it without giving it a number. Cy and Di become 1 and 2 in sheet order instead of
        ' keeping 90 and 80. Imported rows come back with an empty ZipCode, unlike rows written by
        ' MakeDatabase.
        Dim screen As Form = ExcelScreen(Row(90, "5559000", "Cy"), {0, "", "", "", "Town"}, Row(80, "5558000", "Di"))
        Click(screen, "importButton", "The data has been replaced.")
        Assert.Equal({"1|5559000|Cy|Cy Street|Town||RES|40.5|-70.5", "2|5558000|Di|Di Street|Town||RES|40.5|-70.5"},
                     ReadDatabase(Utility.DefaultPath & "ali.mdb"))
    End Sub

    <Fact>
    Public Sub ImportThatTheDatabaseRefusesLeavesTheTableAsItWas()
        Dim screen As Form = ExcelScreen(Row(90, "5559000", "Cy"), Row(80, "5558000", "Di"))
        Dim database As String = Utility.DefaultPath & "ali.mdb"
        Dim before As List(Of String) = ReadDatabase(database)
        ' A rule in the database, as an Access validation rule is, refuses the second row.
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & database)
            cn.Open()
            ' The trigger is added after the snapshot, on its own connection that closes before
            ' the click, so the screen meets it only when Di's insert aborts.
            Call New Mono.Data.Sqlite.SqliteCommand("CREATE TRIGGER NoDi BEFORE INSERT ON ALItable WHEN NEW.Name = 'Di' BEGIN SELECT RAISE(ABORT, 'Di is refused'); END", cn).ExecuteNonQuery()
        End Using
        Dim texts As List(Of String) = Messages(Sub() Ctl(Of Button)(screen, "importButton").PerformClick())
        Assert.EndsWith("in Exel.importButton_Click", texts.Last())
        Assert.DoesNotContain("The data has been replaced.", texts)
        ' The table is unchanged, so old rows 7 and 40 survive as well: the whole replace is
        ' undone when one insert fails.
        Assert.Equal(before, ReadDatabase(database))
    End Sub

    <Fact>
    Public Sub ImportAddsOnlyNewPhonesNumberedOnFromTheHighest()
        Dim screen As Form = ExcelScreen(Row(1, "5550002", "Bob"), Row(2, "5553000", "Cy"), Row(3, "5554000", "Di"))
        Ctl(Of RadioButton)(screen, "rbtnAppend").Checked = True
        ' Bob's phone 5550002 is already row 40, so one phone is skipped. Cy and Di ignore their
        ' sheet numbers 2 and 3 and take 41 and 42, one past the highest AliNo.
        Click(screen, "importButton", "1 phones were skipped because they are already in the database.")
        Assert.Equal({"7|5550001|Ann|Ann Street|Town|01000|RES|40.5|-70.5", "40|5550002|Bob|Bob Street|Town|01000|RES|40.5|-70.5",
                      "41|5553000|Cy|Cy Street|Town||RES|40.5|-70.5", "42|5554000|Di|Di Street|Town||RES|40.5|-70.5"},
                     ReadDatabase(Utility.DefaultPath & "ali.mdb"))
    End Sub

    <Fact>
    Public Sub ExportWritesTheTableMakingItsFolder()
        Dim screen As Form = ExcelScreen()
        Dim target As String = Path.Combine(Utility.DefaultPath, "new", "ALI.xls")
        Ctl(Of TextBox)(screen, "txtExcel").Text = target
        ' No message is expected, and the folder "new" does not exist beforehand, so the export
        ' must create it.
        Click(screen, "exportButton")
        Assert.Equal({String.Join("|", Header), "7|5550001|Ann|Ann Street|Town|01000|RES|40.5|-70.5",
                      "40|5550002|Bob|Bob Street|Town|01000|RES|40.5|-70.5"}, ReadWorkbook(target, "ALItable"))
    End Sub

    <Fact>
    Public Sub TemplateHasTheColumnsAndElevenSampleRows()
        Dim screen As Form = ExcelScreen()
        Dim template As String = Utility.DefaultPath & "AliTemplate.xls"
        Click(screen, "ExcelTemplateButton", template & " has been created.")
        Dim rows As List(Of String) = ReadWorkbook(template, "ALItable")
        Assert.Equal(12, rows.Count)
        Assert.Equal(String.Join("|", Header), rows(0))
        ' Row 11 is the last sample row: AliNo 10, then eight cells that each hold a single space.
        Assert.Equal("10| | | | | | | | ", rows(11))
    End Sub

    <Fact>
    Public Sub ImportRefusesMissingFilesSheetsAndColumns()
        Dim screen As Form = ExcelScreen(Row(1, "5553000", "Cy"))
        Dim box As TextBox = Ctl(Of TextBox)(screen, "txtExcel")
        Dim other As String = Utility.DefaultPath & "Other.xls"
        box.Text = ""
        Click(screen, "importButton", "Both the excel file and the database must be identified.")
        box.Text = other
        Click(screen, "importButton", "The file " & other & " does not exist.")
        MakeWorkbook(other, "Sheet1", {Header})
        Click(screen, "importButton", "The ALI Excel file you choose must have a worksheet named ALItable", "No data was retrieved from the Excel file.")
        ' Take(8) drops Longitude from the header while the data row keeps nine values. The
        ' database still holding its two rows shows that nothing was imported.
        MakeWorkbook(other, "ALItable", {Header.Take(8).ToArray(), Row(1, "5553000", "Cy")})
        Dim texts As List(Of String) = Messages(Sub() Ctl(Of Button)(screen, "importButton").PerformClick())
        Assert.StartsWith("The FIRST row of the Excel file must contain these names", texts(0))
        Assert.Equal("No data was retrieved from the Excel file.", texts(1))
        Assert.Equal(2, ReadDatabase(Utility.DefaultPath & "ali.mdb").Count)
    End Sub
End Class
