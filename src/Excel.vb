Imports System.IO
Imports System.Data.OleDb
''' <summary>
''' This form moves ALItable rows between an Access database and an Excel sheet, and it can also
''' write an empty template.
''' </summary>
Public Class Excel

    ''' <summary>
    ''' This value is passed to HandleError by every handler on this form.
    ''' </summary>
    Private Const EGO As String = "Exel."

    ''' <summary>
    ''' Replace mode deletes every row first. Append mode adds only phones not already in the table
    ''' and continues the ALINo sequence.
    ''' </summary>
    Private Sub importButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importButton.Click
        Try
            ' This routine replaces or appends the existing data with data in the selected Excel file
            Dim excelDT As New DataTable
            Dim accessData As New DataSet
            Dim accessDT As New DataTable
            Dim lastAliNo, nextAliNo, dups As Integer
            Dim newphoneNo As Long
            Dim aliRows(), phoneRows() As DataRow

            lastAliNo = 0 : nextAliNo = 0 : dups = 0

            ' Need both a path to the database and the Excel file
            If txtDatabase.Text.Trim = "" Or txtExcel.Text.Trim = "" Then
                MessageBox.Show("Both the excel file and the database must be identified.")
                Exit Sub
            End If

            ' Determine if the database actually exists
            If Not File.Exists(txtDatabase.Text.Trim) Then
                MessageBox.Show("The file " & txtDatabase.Text.Trim & " does not exist.")
                Exit Sub
            End If

            ' Determine if the Excel file actually exists.
            If Not File.Exists(txtExcel.Text.Trim) Then
                MessageBox.Show("The file " & txtExcel.Text.Trim & " does not exist.")
                Exit Sub
            End If

            ' Retrieve the data from Excel
            excelDT = GetExcelData(txtExcel.Text.Trim)
            If excelDT Is Nothing Then
                MessageBox.Show("No data was retrieved from the Excel file.")
                Exit Sub
            End If

            ' Retrieve the database information from Access
            accessData = GetAccessData(txtDatabase.Text.Trim)
            ' An empty DataSet means no Access table was returned.
            If accessData.Tables.Count = 0 Then
                MessageBox.Show("Unable to obtain the access data.")
                Exit Sub
            Else
                ' Set up the table
                accessDT = accessData.Tables(0)
            End If

            If rbtnReplace.Checked Then
                ' We are going to replace the data from Excel into the Access table.  The first step is to delete everything in the Access data.
                ' The rows are only marked, so UpdateAccess below deletes them together with adding
                ' the new rows, and an error before or during it leaves the table as it was.
                For Each row As DataRow In accessDT.Rows
                    row.Delete()
                Next

            Else

                ' We are appending to the existing table.  We need to cycle through the data in the Excel table.  If it is in the access table (determined by phone
                ' number), we will skip it.  If it isn't, we will add it, but we need to find the next increment for AliNo.  If all of the phone numbers are in the
                ' database, nothing will be added so it is not necessary to know what to increment from.
                aliRows = accessDT.Select("ALINo > -1", "ALINo DESC")
                ' The rows are sorted by ALINo descending, so the first one holds the highest
                ' number in use. With an empty table lastAliNo stays 0 and the first new row gets
                ' 1.
                If aliRows.Length > 0 Then
                    lastAliNo = CInt(aliRows(0)("AliNo"))
                    nextAliNo = lastAliNo
                End If

                For Each row As DataRow In excelDT.Rows
                    ' Single quotes in the phone number are doubled so the value cannot end the
                    ' quoted literal early and break the Select filter expression.
                    phoneRows = accessDT.Select("PhoneNo = '" & row.Item("PhoneNo").ToString.Replace("'", "''") & "'")
                    If phoneRows.Length = 0 Then
                        ' New rows continue from the highest existing number. For example, if the
                        ' highest ALINo is 40 and three phones are new, they get 41, 42 and 43.
                        ' Duplicates use no number.
                        nextAliNo += 1 ' New ALINo
                        row.Item("AliNo") = nextAliNo
                    Else
                        dups += 1
                        ' Delete only marks the row, so the For Each enumeration can continue.
                        row.Delete() ' This row is already in the database
                    End If
                Next
                ' This removes the rows marked by Delete, so the copy loop below sees only the new
                ' phones.
                excelDT.AcceptChanges()

            End If

            newphoneNo = 0
            ' Now we go through the remaining excel data and add it to the Access table
            For Each row As DataRow In excelDT.Rows
                ' Rows whose phone, name and address are all empty are skipped, and they do not
                ' advance newphoneNo.
                If row.Item("PhoneNo").ToString <> "" Or row.Item("Name").ToString <> "" Or row.Item("Address").ToString <> "" Then
                    newphoneNo += 1
                    ' ImportRow keeps the row state, so each copy enters accessDT as an Added row
                    ' rather than as an unchanged one.
                    row.SetAdded()
                    ' The following lines are unnecessary since phone numbers from Excel are now permitted to be non-unique but all entries must have a valid 
                    ' phone number.
                    If row!PhoneNo.ToString = "" Then row.Item("PhoneNo") = newphoneNo
                    'End of unnecessary lines
                    If rbtnReplace.Checked Then
                        ' The table was emptied, so in replace mode the kept rows are numbered 1,
                        ' 2, 3… in sheet order. In append mode the numbers set in the first loop
                        ' are kept.
                        row.Item("ALIno") = newphoneNo
                    End If
                    If row!PhoneNo.ToString = "" Then row.Item("PhoneNo") = " "
                    accessDT.ImportRow(row)
                End If
            Next

            ' Now make sure the changes are committed.  At this point, if the table is saved, the database will have the uploaded data
            UpdateAccess(accessData)

            If dups > 0 Then
                MessageBox.Show(dups.ToString & " phones were skipped because they are already in the database.")
            Else
                MessageBox.Show("The data has been replaced.")
            End If

        Catch ex As Exception
            HandleError(ex, EGO, "importButton_Click")
        End Try
    End Sub


    ''' <summary>
    ''' This writes the first table from the database to the named Excel file and creates the folder
    ''' if it is missing.
    ''' </summary>
    Private Sub exportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportButton.Click
        Try
            ' This routine sends the database data out to the selected Excel spreadsheet.

            ' Determine if the database actually exists
            If File.Exists(txtDatabase.Text.Trim) = False Then
                MessageBox.Show("The file " & txtDatabase.Text.Trim & " does not exist.")
                Exit Sub
            End If

            ' An Excel file must be specified.
            If txtExcel.Text.Trim = "" Then
                MessageBox.Show("Specify an Excel file to receive the data.", "No Excel File", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Retrieve the data
            Dim accessData As DataSet = GetAccessData(txtDatabase.Text.Trim)
            Dim accessTable As DataTable = accessData.Tables(0)

            ' Determine if the path for the Excel file needs to be created.
            Dim path As String
            ' For "/data/out.xls" this gives "/data" (on Windows, "C:\Data\out.xls" gives "C:\Data"). A
            ' name with no separator gives -1, Substring then throws, and HandleError reports it.
            Dim y As Integer = txtExcel.Text.LastIndexOf(IO.Path.DirectorySeparatorChar)
            path = txtExcel.Text.Substring(0, y)
            If Directory.Exists(path) = False Then
                Directory.CreateDirectory(path)
            End If

            ' Now create the Excel data
            PutExcelData(accessTable, txtExcel.Text)

        Catch ex As Exception
            HandleError(ex, EGO, "exportButton_Click")
        End Try
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Close()
    End Sub


    Private Sub browse4Excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browse4Excel.Click
        Try
            ' The purpose of this routine is create a path to the selected Excel file, which may or may not exist.
            ' If the file does exist, enabled the import button and the export button if the path to a database is valid.
            dlg.InitialDirectory = DefaultPath
            ' The Excel file need not exist yet, because export can create it.
            dlg.CheckFileExists = False
            dlg.AddExtension = True
            dlg.CheckPathExists = False
            dlg.DefaultExt = "xls"
            dlg.FileName = ""
            dlg.Filter = "Excel files (*.xls)|*.XLS|" & "All files (*.*)|*.*"

            ' Display the OpenFileDialog by calling ShowDialog method. Cancel leaves the box as it was.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

            ' Now set the text.
            txtExcel.Text = dlg.FileName
            If File.Exists(txtDatabase.Text.Trim) Then
                exportButton.Enabled = True
                ExcelTemplateButton.Enabled = True
                ' Import needs both files to exist.
                If File.Exists(txtExcel.Text.Trim) Then importButton.Enabled = True
            Else
                exportButton.Enabled = False
                ExcelTemplateButton.Enabled = False
            End If
        Catch ex As Exception
            HandleError(ex, EGO, "browse4Excel_Click")
        End Try
    End Sub

    Private Sub browseForDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseForDB.Click
        Try
            ' The purpose of this routine is to specify the path to an access file which already exists.
            ' If the database exists and the excel file exists, it enables the export button.
            dlg.InitialDirectory = DefaultPath
            ' The database must already exist. Nothing on this screen creates it.
            dlg.CheckFileExists = True
            dlg.AddExtension = False
            dlg.DefaultExt = "*.mdb"
            dlg.FileName = ""
            dlg.Filter = "Access files (*.mdb)|*.MDB|" & "All files (*.*)|*.*"

            ' Display the OpenFileDialog by calling ShowDialog method. Cancel leaves the box as it was.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

            ' Now set the text.
            txtDatabase.Text = dlg.FileName
            If File.Exists(txtDatabase.Text.Trim) Then
                ExcelTemplateButton.Enabled = True
                If File.Exists(txtExcel.Text.Trim) Then
                    exportButton.Enabled = True
                Else
                    exportButton.Enabled = False
                End If
            Else
                exportButton.Enabled = False
                ExcelTemplateButton.Enabled = False
                ' Do not enable the import button
            End If

        Catch ex As Exception
            HandleError(ex, EGO, "browseForDB_Click")
        End Try
    End Sub

    Private Sub Excel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim databaseFound, excelfound As Boolean
            Dim msg As String
            databaseFound = False : excelfound = False : msg = ""
            ' Set default values for this form.  The database would be set by the main form.
            txtDatabase.Text = DefaultPath & AccessFileName
            txtExcel.Text = DefaultPath & DefaultExelFileName
            If File.Exists(DefaultPath & AccessFileName) Then databaseFound = True
            If File.Exists(DefaultPath & DefaultExelFileName) Then excelfound = True
            If Not databaseFound Then
                msg = "Could not find " & AccessFileName & " in the expected place."
                ' We can't do anything with this screen if there is no database
                txtDatabase.Text = ""
                ExcelTemplateButton.Enabled = False
            End If
            If Not excelfound Then
                If msg.Length <> 0 Then msg &= vbCrLf
                msg &= "Could not find " & DefaultExelFileName & " in the expected place."
                txtExcel.Text = ""
            End If
            If Not databaseFound Or Not excelfound Then
                msg &= vbCrLf & "Browse for the missing file(s)."
                Windows.Forms.MessageBox.Show(msg)
            End If
            ' Import stays disabled until both default files are present or browsing finds them.
            If Not databaseFound Or Not excelfound Then importButton.Enabled = False

        Catch ex As Exception
            HandleError(ex, EGO, "Excel_Load")
        End Try
    End Sub

    Private Sub ExcelTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelTemplateButton.Click
        Try
            ' The template is always written to DefaultPath, whatever name is in the Excel box.
            Dim strExcelTemplate As String = DefaultPath & "AliTemplate.xls"
            Dim accessData As DataSet = GetAccessData(txtDatabase.Text.Trim)

            If File.Exists(strExcelTemplate) Then
                If MessageBox.Show(strExcelTemplate & " already exists.  Would you like to replace it?", _
                                   "Replace", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If

            If CreateExcelTemplate(accessData.Tables(0), strExcelTemplate) Then
                MessageBox.Show(strExcelTemplate & " has been created.")
            Else
                MessageBox.Show("Could not create " & strExcelTemplate & ".")
            End If


        Catch ex As Exception
            HandleError(ex, EGO, "ExcelTemplateButton_Click")
        End Try
    End Sub
End Class
