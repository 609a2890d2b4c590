''' <summary>
''' Edits a single-table Access database of phone records in a bound grid and writes the changes
''' back. GetTheData binds the first table of the data set returned by GetAccessData. Save passes
''' that same data set to UpdateAccess, and cancel rejects its changes. CellEnter captures a phone
''' number before editing so that CellEndEdit can restore it when the new value repeats another row.
''' RowsAdded stamps each user-added row with the next AliNo, while FormIsLoading suppresses that
''' stamping during binding.
''' </summary>
Public Class Phones
    Private Const EGO As String = "Phones"
    Private ds As DataSet
    ''' <summary>
    ''' Starts True so that RowsAdded events raised while the grid is first bound do not assign
    ''' keys; GetTheData sets it again around each rebinding.
    ''' </summary>
    Private FormIsLoading As Boolean = True
    ''' <summary>
    ''' Holds the PhoneNo cell's value as it was on entry; CellEndEdit puts it back when the edited
    ''' number duplicates another row.
    ''' </summary>
    Private OrigPhone As String = ""
    Private OrigAliNo As Long
    Private Sub grd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grd.CellEndEdit
        Try
            Dim msg As String = ""
            ' Apostrophes, tildes and double quotes are stripped from any edited cell, not only
            ' phone numbers.
            If grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString.Contains("'") _
            Or grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString.Contains("~") _
            Or grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString.Contains("""") Then
                ' The three Replace calls chain, each reading the value left by the one before, so
                ' an entry such as O'Ne~il ends as ONeil with all three characters gone.
                grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Replace(grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue, "'", "")
                grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Replace(grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue, "~", "")
                grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Replace(grd.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue, """", "")
            End If
            If grd.Columns(e.ColumnIndex).Name = "PhoneNo" Then
                Dim newPhone As String = grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                ' Only a changed number is checked, and the loop skips the edited row, so a cell
                ' left unchanged never reports a clash with itself.
                If newPhone <> OrigPhone Then
                    For i As Integer = 0 To grd.Rows.Count - 1
                        If i <> e.RowIndex Then
                            If grd.Rows(i).Cells(e.ColumnIndex).FormattedValue = newPhone Then
                                ' Rows are reported 1-based, so a clash with grid index 2 is shown
                                ' as row 3.
                                msg = "Phone number " & newPhone & " is already used in row " & (i + 1).ToString
                                MessageBox.Show(msg)
                                grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = OrigPhone
                            End If
                        End If
                    Next
                End If
            End If
        Catch exp As Exception
            HandleError(exp, EGO, "grd_CellEndEdit")
        End Try
    End Sub
    Private Sub grd_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grd.CellEnter
        Try
            ' The new-row placeholder has no stored number, so the original is blanked and a
            ' rejected duplicate there reverts to an empty cell.
            If grd.Rows(e.RowIndex).IsNewRow Then
                OrigPhone = ""
                Return
            End If
            If grd.Columns(e.ColumnIndex).Name = "PhoneNo" Then
                OrigAliNo = grd.Rows(e.RowIndex).Cells(0).Value
                OrigPhone = grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            End If
        Catch exp As Exception
            HandleError(exp, EGO, "grd_CellEnter")
        End Try
    End Sub
    Private Sub grd_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grd.RowsAdded
        'Grid.Rows.Count will increase by one BEFORE this event fires (and EACH time the count increases)
        'Grid.CurrentRow will be pointing at the newly created row
        'In a bound grid, when RowsAdded fires, the underlying table has already added a row.
        Try
            Dim NewAliNo As Integer = 1
            ' Keys are only assigned to rows the user adds after loading, and the added row is
            ' located through CurrentRow.
            If Not FormIsLoading Then
                If grd.CurrentRow IsNot Nothing Then
                    Dim NewRowIndex As Integer = grd.CurrentRow.Index
                    NewAliNo = NextId()
                    grd.Rows(NewRowIndex).Cells("AliNo").Value = NewAliNo
                End If
            End If
        Catch exp As Exception
            HandleError(exp, EGO, "grd_RowsAdded")
        End Try
    End Sub
    Private Function NextId() As Integer
        'This method is useful over and above a datatable's "NewKey" method - NewKey generates
        'a new keyvalue by using the next highest integer over the datatable.  This works in
        'theory, but often column values are too large (33753544027474) and contrary to the
        'definition of the column in the table, which is Integer. Start with one to get us
        'started.  Note that column AliNo is no longer a primary key.
        Dim newKey As Integer = 1
        Try


            ' Filtering on AliNo > -1 and sorting descending puts the largest key first; for keys
            ' 3, 7 and 5 the result is 8, and an empty table gives 1.
            Dim rows As DataRow() = ds.Tables(0).Select("AliNo > -1", "AliNo DESC")
            If rows.Length > 0 Then
                newKey = rows(0).Item("AliNo") + 1
            End If
            Return newKey
        Catch exp As Exception
            HandleError(exp, EGO, "NextId")
            ' On failure the starting value of 1 is returned, so the caller still receives a key.
            Return newKey
        End Try
    End Function
    Private Sub grd_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles grd.RowsRemoved
        Try
        Catch exp As Exception
            HandleError(exp, EGO, "grd_RowsRemoved")
        End Try

    End Sub
    Private Sub Phones_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' A configured path is used only when its file exists; with no configured path, the
            ' default folder and file name are combined instead.
            If AccessFileSpec <> "" Then
                If System.IO.File.Exists(AccessFileSpec) Then
                    txtDatabase.Text = AccessFileSpec
                End If
            Else
                txtDatabase.Text = DefaultPath & AccessFileName
            End If
            If System.IO.File.Exists(txtDatabase.Text) Then
                GetTheData()
            Else
                MessageBox.Show("The database could not be located.  Use the ... button to locate your database.", "Missing Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Saving stays disabled until browseButton_Click loads a database and sets ds.
                saveButton.Enabled = False
            End If
        Catch exp As Exception
            HandleError(exp, EGO, "Phones_Load")
        End Try

    End Sub
    Private Sub GetTheData()
        Try
            FormIsLoading = True
            ' Unbinding before clearing lets the grid be emptied and rebound when another database
            ' is chosen.
            grd.DataSource = Nothing
            grd.Rows.Clear()
            If System.IO.File.Exists(txtDatabase.Text) Then
                ds = GetAccessData(txtDatabase.Text)
                If ds.Tables.Count = 1 Then
                    grd.DataSource = ds.Tables(0)
                    ' Processes pending messages while FormIsLoading is still True, before the
                    ' generated columns are sized and AliNo is hidden.
                    Application.DoEvents()
                    grd.Columns("Town").Width = 75
                    grd.Columns("ZipCode").Width = 50
                    grd.Columns("PhoneClass").Width = 75
                    grd.Columns("Latitude").Width = 75
                    grd.Columns("Longitude").Width = 75
                    grd.Columns("AliNo").Visible = False

                Else
                    MessageBox.Show("There is either no table or more than one table.")
                End If
            End If
            FormIsLoading = False
        Catch exp As Exception
            FormIsLoading = False
            HandleError(exp, EGO, "GetTheData")
        End Try
    End Sub

    Private Sub saveButton_Click(sender As Object, e As EventArgs) Handles saveButton.Click
        Try

            ' The whole data set, with its pending row changes, goes to UpdateAccess before it is
            ' disposed and the form closes.
            UpdateAccess(ds)
            ds.Dispose()
            FormIsLoading = False
            Me.Close()
        Catch exp As Exception
            HandleError(exp, EGO, "saveButton_Click")
        End Try
    End Sub

    Private Sub cancelButton_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Try
            ' ds stays unset if no database was loaded; RejectChanges discards every pending edit
            ' before disposal.
            If ds IsNot Nothing Then
                ds.RejectChanges()
                ds.Dispose()
            End If
            Me.Close()
        Catch exp As Exception
            HandleError(exp, EGO, "cancelButton_Click")
        End Try

    End Sub
    Private Sub browseButton_Click(sender As Object, e As EventArgs) Handles browseButton.Click
        Try
            Dim fileSpec As String = ""
            dlg.FileName = "Ali.mdb"
            dlg.DefaultExt = "mdb"
            dlg.InitialDirectory = DefaultPath
            dlg.CheckFileExists = True
            dlg.Filter = "Access files (*.mdb)|*.MDB|All files (*.*)|*.*"
            ' On cancel, FileName keeps the preset name, which must not be loaded.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            fileSpec = dlg.FileName
            If System.IO.File.Exists(fileSpec) Then
                txtDatabase.Text = fileSpec
                GetTheData()
                ' Re-enables saving that Phones_Load disabled when no database was found.
                saveButton.Enabled = True
            Else
                MessageBox.Show("File " & fileSpec & " does not exist or no file was chosen.")
            End If
        Catch exp As Exception
            HandleError(exp, EGO, "browseButton_Click")
        End Try

    End Sub

End Class
