' A form for editing the call-type and unit-name lists kept in an ini file, and for moving those
' lists to and from Excel workbooks. Loading fills _Ds with a CallType and a UnitName table, each
' bound to its own grid, and every button works on that same DataSet and on the path in
' txtIniFile. Save copies the ini file to a timestamped backup, then reads the backup line by line
' and recreates the ini file from it, putting the table rows in place of the old CallType and Unit
' lines. It then deletes backups older than five days. Imports change only the tables in memory,
' so nothing reaches the ini file until Save is pressed.
Imports System.IO

Public Class TypesAndUnits
    Const EGO As String = "TypesAndUnits"

    ''' <summary>
    ''' Shared by all handlers and replaced as a whole by GetData; Save refuses to run unless it
    ''' holds exactly two tables.
    ''' </summary>
    Private _Ds As New DataSet
    Private Sub TypesAndUnits_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' DefaultPath and IniFileName are joined with no separator added, so any separator
            ' must already be part of DefaultPath.
            txtIniFile.Text = DefaultPath & IniFileName
            If File.Exists(txtIniFile.Text) Then
                GetData(txtIniFile.Text)
            Else
                MessageBox.Show("Browse to the file location.")
                ' With the box cleared, Save stops at its file check until Browse supplies a path.
                txtIniFile.Text = ""
            End If


        Catch ex As Exception
            HandleError(ex, EGO, "closeButton_Click")
        End Try

    End Sub
    Private Sub GetData(ByVal FileSpec As String)
        ' A fresh DataSet keeps tables from a previously loaded file from staying behind; the
        ' grids are then rebound to the new tables, whose names WriteData depends on.
        _Ds = New DataSet
        GetIniSection(FileSpec, _Ds)
        grdCallType.DataSource = _Ds.Tables("CallType")
        grdUnit.DataSource = _Ds.Tables("UnitName")
    End Sub


    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeButton.Click

        Try
            Me.Close()

        Catch ex As Exception
            HandleError(ex, EGO, "closeButton_Click")
        End Try

    End Sub


    Private Sub saveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveButton.Click
        Dim Writer As StreamWriter = Nothing
        Dim Reader As StreamReader = Nothing
        Try
            If _Ds Is Nothing Then
                MessageBox.Show("The data has not been retrieved from the initial file.")
                Exit Sub
            End If
            If _Ds.Tables.Count <> 2 Then
                MessageBox.Show("The data has not been retrieved from the initial file.")
                Exit Sub
            End If

            If Not File.Exists(txtIniFile.Text) Then
                MessageBox.Show("Use the ... button to browse to the file.")
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            ' Builds a yyyyMMddHHmm prefix by padding single digits, so 9:05 adds "0905". The
            ' resolution is one minute, so two saves in the same minute reuse one backup name,
            ' which the Copy below overwrites.
            Dim BackupFile As String
            BackupFile = Now.Year.ToString
            If Now.Month < 10 Then
                BackupFile = BackupFile & "0" & Now.Month.ToString
            Else
                BackupFile = BackupFile & Now.Month.ToString
            End If
            If Now.Day < 10 Then
                BackupFile = BackupFile & "0" & Now.Day.ToString
            Else
                BackupFile = BackupFile & Now.Day.ToString
            End If
            If Now.Hour < 10 Then
                BackupFile = BackupFile & "0" & Now.Hour.ToString
            Else
                BackupFile = BackupFile & Now.Hour.ToString
            End If
            If Now.Minute < 10 Then
                BackupFile = BackupFile & "0" & Now.Minute.ToString
            Else
                BackupFile = BackupFile & Now.Minute.ToString
            End If
            BackupFile = BackupFile & "Backup.ini"

            Dim PosOfSlash As Integer
            Dim PathName As String
            ' With no directory separator the index is -1, so PathName is empty and the backup lands
            ' in the current directory.
            PosOfSlash = txtIniFile.Text.LastIndexOf(Path.DirectorySeparatorChar)
            PathName = txtIniFile.Text.Substring(0, PosOfSlash + 1)
            BackupFile = PathName & BackupFile

            ' The backup becomes the source for the rewrite, so the old content survives on disk
            ' if writing the new file fails partway.
            File.Copy(txtIniFile.Text, BackupFile, True)
            ' The reader must be opened on the backup before the original is deleted and recreated
            ' below.
            Reader = File.OpenText(BackupFile)
            If File.Exists(txtIniFile.Text) Then
                File.Delete(txtIniFile.Text)
            End If
            Writer = File.CreateText(txtIniFile.Text)

            WriteData(Writer, Reader)

            ' Closing the writer flushes its buffered lines; until then the new ini file may be
            ' incomplete on disk.
            Reader.Close()
            Writer.Close()
            Reader.Dispose()
            Writer.Dispose()
            RemoveOldestBackups(PathName)
            Cursor = Cursors.Default
            MessageBox.Show("The data has been saved.")
        Catch ex As Exception
            ' The files are closed so that a later Save can delete and recreate the ini file.
            If Reader IsNot Nothing Then Reader.Close()
            If Writer IsNot Nothing Then Writer.Close()
            Cursor = Cursors.Default
            HandleError(ex, EGO, "saveButton_Click")
        End Try
    End Sub

    Private Sub RemoveOldestBackups(ByVal PathName As String)
        Try
            Dim IsBackupFile As Boolean = False
            ' The test runs on the full path returned, so the digit check below is what actually
            ' picks out backups.
            Dim Files = From file In Directory.EnumerateFiles(PathName, "*.ini") _
                        Where file.ToLower.Contains("backup")

            Dim AFile As String
            Dim CreateDate As DateTime
            Dim Position As Integer
            For Each FileSpec As String In Files
                ' PathName ends with the separator, so removing it leaves just the file name.
                AFile = FileSpec.Replace(PathName, "")
                IsBackupFile = True
                ' Length above 8 keeps Chars(0) to Chars(7) in range. A name made of twelve digits
                ' followed by Backup.ini passes. A name such as 911trainerBackup.ini fails at its
                ' fourth character.
                If AFile.Length > 8 Then
                    For Position = 0 To 7
                        If Not IsNumeric(AFile.Chars(Position)) Then
                            IsBackupFile = False
                            Exit For
                        End If
                    Next
                Else
                    IsBackupFile = False
                End If

                If IsBackupFile Then
                    ' Age is judged by the file's creation time, not by the timestamp in its name.
                    CreateDate = File.GetCreationTime(FileSpec)
                    If DateAndTime.DateDiff(DateInterval.Day, CreateDate, Now) > 5 Then
                        File.Delete(FileSpec)
                    End If
                End If
            Next

        Catch ex As Exception
            HandleError(ex, EGO, "saveButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the backup to the new file line by line. A line containing
    ''' [IncidentCardConfiguration] opens the section and only a line containing
    ''' [HostNameConfiguration] closes it. Inside the section, every line starting with CallType or
    ''' Unit is dropped. At the first such line, the whole matching table is written in its place.
    ''' If the section has no CallType line, no call types are written at all. The same holds for
    ''' units.
    ''' </summary>
    Private Sub WriteData(ByRef aWriter As StreamWriter, ByRef aReader As StreamReader)

        Try

            Dim Line As String = ""
            Dim InIncidentCardConfiguration As Boolean
            Dim DoneWriting As Boolean
            InIncidentCardConfiguration = False
            DoneWriting = False
            Dim DoneWritingUnits As Boolean = False
            ' Committing removes rows deleted in the grid, which would otherwise throw when their
            ' items are read during the writes below.
            _Ds.Tables("CallType").AcceptChanges()
            _Ds.Tables("UnitName").AcceptChanges()
            _Ds.AcceptChanges()
            While Not aReader.EndOfStream
                Line = aReader.ReadLine
                If Line.Contains("[IncidentCardConfiguration]") Then
                    InIncidentCardConfiguration = True
                End If
                If Line.Contains("[HostNameConfiguration]") Then
                    InIncidentCardConfiguration = False
                End If
                If InIncidentCardConfiguration Then
                    If Line.StartsWith("CallType") Then
                        If Not DoneWriting Then
                            WriteCallTypes(aWriter)
                            DoneWriting = True
                        End If
                    End If

                    If Line.StartsWith("Unit") Then
                        If Not DoneWritingUnits Then
                            WriteUnits(aWriter)
                            DoneWritingUnits = True
                        End If
                    End If
                    ' Section headers and other keys inside the section pass through unchanged;
                    ' this includes the header line that set the flag.
                    If Not Line.StartsWith("CallType") AndAlso Not Line.StartsWith("Unit") Then
                        aWriter.WriteLine(Line)
                    End If

                Else
                    aWriter.WriteLine(Line)
                End If
            End While

        Catch ex As Exception
            HandleError(ex, EGO, "WriteData")
            ' Save must not report success for a file that was not fully written.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes three lines per row, in the order Code, Priority, Description, numbered from 1 and
    ''' padded to two digits. The third row gives CallType03Code=…, while a hundredth row gives
    ''' CallType100Code. A DBNull value writes as an empty string, leaving a line such as
    ''' CallType03Priority=.
    ''' </summary>
    Private Sub WriteCallTypes(ByVal aWriter As StreamWriter)

        Try
            Dim Code As String = "CallType{0}Code="
            Dim Priority As String = "CallType{0}Priority="
            Dim Description As String = "CallType{0}Description="
            Dim CodeLine As String = ""
            Dim DescriptionLine As String = ""
            Dim PriorityLine As String = ""
            Dim ColumnIndex As Integer = 0
            Dim Occurence As String = ""
            For Each Row As DataRow In _Ds.Tables("CallType").Rows
                ' Counts rows despite its name; the numbering restarts at 1 on each call.
                ColumnIndex = ColumnIndex + 1
                If ColumnIndex < 10 Then
                    Occurence = "0" & ColumnIndex.ToString
                Else
                    Occurence = ColumnIndex.ToString
                End If
                CodeLine = String.Format(Code, Occurence) & Row.Item("Code").ToString
                PriorityLine = String.Format(Priority, Occurence) & Row.Item("Priority").ToString
                DescriptionLine = String.Format(Description, Occurence) & Row.Item("Description").ToString
                aWriter.WriteLine(CodeLine)
                aWriter.WriteLine(PriorityLine)
                aWriter.WriteLine(DescriptionLine)
            Next

        Catch ex As Exception
            HandleError(ex, EGO, "WriteCallTypes")
            ' Save must not report success for a file that was not fully written.
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Writes one UnitNNName= line per row of the UnitName table, reading its UnitName column and
    ''' numbering rows the same way WriteCallTypes does.
    ''' </summary>
    Private Sub WriteUnits(ByVal aWriter As StreamWriter)

        Try
            Dim AUnitName As String = "Unit{0}Name="
            Dim Units As String = ""
            Dim ColumnIndex As Integer = 0
            Dim Occurence As String = ""
            For Each Row As DataRow In _Ds.Tables("UnitName").Rows
                ColumnIndex = ColumnIndex + 1
                If ColumnIndex < 10 Then
                    Occurence = "0" & ColumnIndex.ToString
                Else
                    Occurence = ColumnIndex.ToString
                End If
                Units = String.Format(AUnitName, Occurence) & Row.Item("UnitName").ToString
                aWriter.WriteLine(Units)
            Next

        Catch ex As Exception
            HandleError(ex, EGO, "WriteUnits")
            ' Save must not report success for a file that was not fully written.
            Throw
        End Try

    End Sub

    Private Sub browseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles browseButton.Click
        Try
            ' dlg is shared by every button and keeps its last settings. CheckFileExists set here
            ' stays True for later imports until Export sets it to False.
            dlg.Filter = "Configuration files (*.ini)|*.ini|All files (*.*)|*.*"
            dlg.CheckFileExists = True
            dlg.FileName = "911trainer.ini"
            dlg.InitialDirectory = DefaultPath
            ' On cancel, FileName keeps its preset value, so the loaded file and path are kept.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            txtIniFile.Text = dlg.FileName
            ' With CheckFileExists on, the dialog returns only existing files, so this branch
            ' normally loads the chosen file.
            If File.Exists(txtIniFile.Text.Trim) Then
                GetData(txtIniFile.Text)
            Else
                MessageBox.Show("No file has been selected.")
            End If
        Catch ex As Exception
            HandleError(ex, EGO, "browseButton_Click")
        End Try
    End Sub


    ''' <summary>
    ''' Loads both lists from one workbook into the current _Ds. The ini path is unchanged, so a
    ''' later Save writes these rows into the file named in txtIniFile.
    ''' </summary>
    Private Sub importButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importButton.Click
        Try
            dlg.InitialDirectory = DefaultPath

            dlg.Filter = "Old Excel files (*.XLS)|*.XLS|New Excel Files (*.XLSX)|*.XLSX"
            dlg.FileName = EGO
            If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' Unbinding before the load and rebinding after makes the grid show whatever CallType
            ' table the helper leaves in _Ds.
            grdCallType.DataSource = Nothing
            GetCallTypesFromExcel(dlg.FileName, _Ds)
            grdCallType.DataSource = _Ds.Tables("CallType")
            GetUnitsFromExcel(dlg.FileName, _Ds)
            grdUnit.DataSource = Nothing
            grdUnit.DataSource = _Ds.Tables("UnitName")
            MessageBox.Show("The data has been imported.  Make any changes you like and choose the save button.")
        Catch ex As Exception
            HandleError(ex, EGO, "importButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The grids are rebound before exporting, and the export then reads the same two tables from
    ''' _Ds.
    ''' </summary>
    Private Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        Try
            dlg.InitialDirectory = DefaultPath

            dlg.Filter = "Old Excel files (*.XLS)|*.XLS|New Excel Files (*.XLSX)|*.XLSX"
            dlg.FileName = EGO
            ' Turned off so that a new workbook name can be chosen; the setting stays off for
            ' later dialogs until Browse turns it back on.
            dlg.CheckFileExists = False
            If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                grdCallType.DataSource = _Ds.Tables("CallType")
                grdUnit.DataSource = _Ds.Tables("UnitName")
            Else
                Exit Sub
            End If
            ' TypesAndUnitsToExcel reports its outcome as a Boolean rather than by throwing, so
            ' failure is shown here as a message.
            If TypesAndUnitsToExcel(_Ds, dlg.FileName) Then
                MessageBox.Show("Data has been exported to two worksheets in " & dlg.FileName)
            Else
                MessageBox.Show("Something went wrong.")
            End If
        Catch ex As Exception
            HandleError(ex, EGO, "ExportButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the combined import, but only the CallType table and its grid are refreshed; units
    ''' in memory are left as they are.
    ''' </summary>
    Private Sub ImpotTypesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpotTypesButton.Click
        Try
            dlg.InitialDirectory = DefaultPath

            dlg.Filter = "Old Excel files (*.XLS)|*.XLS|New Excel Files (*.XLSX)|*.XLSX"
            dlg.FileName = EGO
            If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            grdCallType.DataSource = Nothing
            GetCallTypesFromExcel(dlg.FileName, _Ds)
            grdCallType.DataSource = _Ds.Tables("CallType")
            MessageBox.Show("The data has been imported.  Make any changes you like and choose the save button.")
        Catch ex As Exception
            HandleError(ex, EGO, "ImpotTypesButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces only the unit list; the call types in memory and their grid are left untouched.
    ''' </summary>
    Private Sub ImportUnitsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportUnitsButton.Click
        Try
            dlg.InitialDirectory = DefaultPath

            dlg.Filter = "Old Excel files (*.XLS)|*.XLS|New Excel Files (*.XLSX)|*.XLSX"
            dlg.FileName = EGO
            If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            GetUnitsFromExcel(dlg.FileName, _Ds)
            grdUnit.DataSource = Nothing
            grdUnit.DataSource = _Ds.Tables("UnitName")
            MessageBox.Show("The data has been imported.  Make any changes you like and choose the save button.")
        Catch ex As Exception
            HandleError(ex, EGO, "ImportUnitsButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The template is always written to DefaultPath under a fixed name, not to a path the user
    ''' picks.
    ''' </summary>
    Private Sub TemplateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplateButton.Click
        Try
            Dim FilePath As String
            FilePath = DefaultPath & "TypesAndUnitsTemplate.xls"
            If File.Exists(FilePath) Then
                If MessageBox.Show(FilePath & " already exists.  Would you like to replace it?", _
                                   "Replace", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question, _
                                   MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            ' The current _Ds is passed along with the path, and success or failure comes back as
            ' a Boolean.
            If CreateTypesAndUnitsTemplate(_Ds, FilePath) Then
                MessageBox.Show(FilePath & " has been created.")
            Else
                MessageBox.Show("Could not create " & FilePath & ".")
            End If
        Catch ex As Exception
            HandleError(ex, EGO, "TemplateButton_Click")
        End Try
    End Sub
End Class
