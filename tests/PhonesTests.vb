''' <summary>
''' Tests the Phones grid editor over an ali.mdb holding Ann as row 3 and Bob as row 8. Edits go
''' through Type, which commits a cell the way a user does and returns any message boxes. Results
''' are checked by reading the database back, so only what Save writes counts.
''' </summary>
Public Class PhonesTests
    Private Shared ReadOnly Ann As String = "3|5550003|Ann|1 Main St|Town|01000|RES|40.5|-70.5"
    Private Shared ReadOnly Bob As String = "8|5550008|Bob|1 Main St|Town|01000|RES|40.5|-70.5"

    ''' <summary>The grid editor on an ali.mdb holding rows 3 and 8.</summary>
    Private Shared Function PhonesScreen() As DataGridView
        Dim folder As String = NewDataFolder()
        MakeDatabase(folder, Ann.Split("|"c), Bob.Split("|"c))
        Dim grid As DataGridView = Ctl(Of DataGridView)(OpenScreen("phonesButton", "Phones"), "grd")
        Assert.Equal({Ann, Bob}, GridRows(grid))
        Return grid
    End Function

    ''' <summary>Types text into a cell as a user does: enter the cell, edit, leave the edit.</summary>
    Private Shared Function Type(grid As DataGridView, row As Integer, column As String, text As String) As List(Of String)
        Return Messages(
            Sub()
                grid.CurrentCell = grid.Rows(row).Cells(column)
                ' BeginEdit(True) selects the cell's text, and EndEdit commits the new text, which
                ' is the point where the grid's checks show their messages.
                grid.BeginEdit(True)
                grid.EditingControl.Text = text
                grid.EndEdit()
            End Sub)
    End Function

    <Fact>
    Public Sub SaveWritesChangedAndDeletedRows()
        Dim grid As DataGridView = PhonesScreen()
        Assert.Empty(Type(grid, 1, "Name", "Robert"))
        grid.ClearSelection()
        grid.Rows(0).Selected = True
        ' The Delete key, as a user presses it with the row selected.
        GetType(DataGridView).GetMethod("ProcessDeleteKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {Keys.Delete})
        Click(grid.FindForm(), "saveButton")
        Assert.Equal({"8|5550008|Robert|1 Main St|Town|01000|RES|40.5|-70.5"}, ReadDatabase(Utility.DefaultPath & "ali.mdb"))
    End Sub

    <Fact>
    Public Sub SaveThatCannotWriteKeepsTheEditorAndItsEdits()
        Dim grid As DataGridView = PhonesScreen()
        Dim database As String = Utility.DefaultPath & "ali.mdb"
        Assert.Empty(Type(grid, 1, "Name", "Robert"))
        ' With ali.mdb moved away the save fails. The screen must report the error but stay open
        ' with Robert still in the grid.
        File.Move(database, database & ".away")
        Dim texts As List(Of String) = Messages(Sub() Ctl(Of Button)(grid.FindForm(), "saveButton").PerformClick())
        Assert.EndsWith("in PhonessaveButton_Click", texts.Last())
        Assert.NotNull(Application.OpenForms("Phones"))
        ' The failed save may leave a new file at the path. File.Delete does nothing when no file
        ' is there, and File.Move would throw if one were.
        File.Delete(database)
        File.Move(database & ".away", database)
        Click(grid.FindForm(), "saveButton")
        Assert.Equal({Ann, "8|5550008|Robert|1 Main St|Town|01000|RES|40.5|-70.5"}, ReadDatabase(database))
    End Sub

    <Fact>
    Public Sub EditsLoseQuotesAndTildesRefuseDuplicatePhonesAndCancelWritesNothing()
        Dim grid As DataGridView = PhonesScreen()
        ' The single quote, tilde and double quote are all stripped, so O'Ne~il"s becomes ONeils.
        Assert.Empty(Type(grid, 0, "Name", "O'Ne~il""s"))
        Assert.Equal("ONeils", grid.Rows(0).Cells("Name").Value)
        ' The message's "row 1" is Ann's row at index 0, so the count is one-based. The refused
        ' edit leaves 5550008 in the cell.
        Assert.Equal({"Phone number 5550003 is already used in row 1"}, Type(grid, 1, "PhoneNo", "5550003"))
        Assert.Equal("5550008", grid.Rows(1).Cells("PhoneNo").Value)
        ' Cancel throws away the accepted ONeils edit too, so the file still holds Ann and Bob.
        Click(grid.FindForm(), "cancelBtn")
        Assert.Equal({Ann, Bob}, ReadDatabase(Utility.DefaultPath & "ali.mdb"))
    End Sub
End Class
