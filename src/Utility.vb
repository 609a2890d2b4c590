' Moves ALI records, call types and unit names between Excel workbooks, an Access database and an
' ini file, using the Jet and ACE OLE DB providers. Failures are shown in a MessageBox through
' HandleError, and most methods then return Nothing, False or an unchanged DataSet rather than
' throwing. Readers return a DataTable or replace a caller's DataSet, while writers delete the
' target workbook and rebuild its worksheets with CREATE TABLE and INSERT. GetAccessData must run
' before UpdateAccess, because it stores the connection string that UpdateAccess opens. The call
' type and unit imports each expect IniData to already hold both CallType and UnitName tables, as
' GetIniSection provides.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb

''' <summary>
''' Every member is Shared, so the class is used without an instance, and the Access fields below
''' are process-wide state shared by all callers.
''' </summary>
Public Class Utility
    ''' <summary>
    ''' Passed to HandleError as the module name; the trailing dot makes messages read like
    ''' "Utility.GetExcelData".
    ''' </summary>
    Private Const EGO As String = "Utility."

    ''' <summary>
    ''' Set by GetAccessData and read by UpdateAccess; it stays Nothing until GetAccessData has run.
    ''' </summary>
    Public Shared AccessCnString As String
    ''' <summary>
    ''' Set by GetAccessData to the file it was asked to load, even when that load then fails.
    ''' </summary>
    Public Shared AccessFileSpec As String = ""
    Public Shared AccessFileName As String = "ali.mdb"
    Public Shared IniFileName As String = "911Trainer.ini"

    Public Shared DefaultExelFileName As String = "ALITable.xls"
    Public Shared DefaultPath As String = "C:\Program Files\ValviZa\"

    ''' <summary>
    ''' Reads worksheet ALItable of an Excel 8.0 workbook, with the first row as headers, and
    ''' returns the table only when all nine required columns are present. Otherwise it shows a
    ''' message and returns Nothing, so callers must test the result.
    ''' </summary>
    Public Shared Function GetExcelData(FileSpec As String) As DataTable

        Try
            Dim Q As String = Chr(34)
            ' IMEX=1 makes the driver read mixed-type columns as text, and the Extended Properties
            ' value is wrapped in double quotes because it contains semicolons of its own.
            Dim cnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=" & Q & _
                                  "Excel 8.0;HDR=Yes;IMEX=1" & Q
            cnStr = String.Format(cnStr, FileSpec)

            ' The $ suffix addresses a worksheet by name, and the brackets are needed because of
            ' the $.
            Dim da As New OleDbDataAdapter("SELECT * from [ALItable$]", cnStr)
            Dim ds As New DataSet
            ' The adapter opens and closes the connection itself, and Fill puts the sheet into the
            ' first table of ds.
            da.Fill(ds)

            Dim dt As DataTable = ds.Tables(0)

            ' Only the presence of each column is tested; column order and any extra columns are
            ' not checked.
            Dim colOK As Boolean = True
            If Not dt.Columns.Contains("AliNo") Then colOK = False
            If Not dt.Columns.Contains("PhoneNo") Then colOK = False
            If Not dt.Columns.Contains("Name") Then colOK = False
            If Not dt.Columns.Contains("Address") Then colOK = False
            If Not dt.Columns.Contains("Town") Then colOK = False
            If Not dt.Columns.Contains("ZipCode") Then colOK = False
            If Not dt.Columns.Contains("PhoneClass") Then colOK = False
            If Not dt.Columns.Contains("Latitude") Then colOK = False
            If Not dt.Columns.Contains("Longitude") Then colOK = False

            If Not colOK Then
                Dim msg As String = "The FIRST row of the Excel file must contain these names in this order."
                msg = msg & vbLf & "ALIno"
                msg = msg & vbLf & "PhoneNo"
                msg = msg & vbLf & "Name"
                msg = msg & vbLf & "Address"
                msg = msg & vbLf & "Town"
                msg = msg & vbLf & "ZipCode"
                msg = msg & vbLf & "PhoneClass"
                msg = msg & vbLf & "Latitude"
                msg = msg & vbLf & "Longitude"
                msg = msg & vbLf & "The actual data begins in row two."
                MessageBox.Show(msg)
                Return Nothing
            End If

            Return dt

        Catch ex As Exception
            ' A missing worksheet surfaces as an exception, and its message text is matched here
            ' to give a specific hint; every other error goes to HandleError. Both paths return
            ' Nothing.
            If ex.Message.Contains("ALItable$' is not a valid name") Then
                MessageBox.Show("The ALI Excel file you choose must have a worksheet named ALItable")
                Return Nothing
            End If
            HandleError(ex, EGO, "GetExcelData")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces ExcelFileSpec with a new workbook holding one ALItable worksheet built from dt's
    ''' columns, then inserts every row of dt. Returns True on success and False after the error has
    ''' been shown.
    ''' </summary>
    Public Shared Function PutExcelData(ByRef dt As DataTable, ExcelFileSpec As String) As Boolean
        Dim str As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=""Excel 8.0;HDR=YES;"""
        str = String.Format(str, ExcelFileSpec)

        ' Created outside the Try so the Catch block can close it.
        Dim olecn As New OleDbConnection(str)

        Try

            ' Removing the old file first means opening the connection starts a fresh workbook, so
            ' the CREATE TABLE below does not meet an existing ALItable sheet.
            If File.Exists(ExcelFileSpec) Then
                File.Delete(ExcelFileSpec)
            End If

            Dim dc As DataColumn
            ' Builds the column list. For example, AliNo as Int32 and Name as String give
            ' "([AliNo] Int, [Name] varchar(255))". The Len(s) > 1 test puts a comma before every
            ' column but the first.
            Dim s As String = "("
            For Each dc In dt.Columns
                If Len(s) > 1 Then s = s & ", "
                s = s & "[" & dc.ColumnName & "] "
                If dc.DataType.ToString = "System.Int32" Then s = s & "Int" Else s = s & "varchar(255)"
            Next
            s = s & ")"

            olecn.Open()
            Dim olecom As New OleDbCommand("CREATE TABLE ALItable " & s, olecn)
            olecom.ExecuteNonQuery()
            Dim row As DataRow
            For Each row In dt.Rows
                ' One command is reused for all rows, so its text and parameters are rebuilt for
                ' each row.
                olecom.CommandText = "INSERT INTO ALItable VALUES ("
                ' OLE DB binds ? placeholders by position, so parameters must be added in the same
                ' column order as the CREATE TABLE list.
                olecom.Parameters.Clear()
                For Each dc In dt.Columns
                    If dc.DataType.ToString = "System.Int32" Then
                        olecom.CommandText &= "?,"
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName))
                    Else
                        olecom.CommandText &= "?,"
                        ' Non-integer values are sent as strings, so a DBNull cell is written as
                        ' an empty string.
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName).ToString)
                    End If
                Next
                ' The loop leaves a trailing comma, which is trimmed before the closing
                ' parenthesis is added.
                If olecom.CommandText.EndsWith(",") Then olecom.CommandText = olecom.CommandText.TrimEnd(",")
                olecom.CommandText &= ")"
                olecom.ExecuteNonQuery()
            Next

            olecn.Close()

            Return True

        Catch ex As Exception
            HandleError(ex, EGO, "PutExcelData")
            olecn.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the same ALItable worksheet as PutExcelData but fills it with placeholder rows
    ''' instead of dt's data. Only dt's column names and types are used.
    ''' </summary>
    Public Shared Function CreateExcelTemplate(ByRef dt As DataTable, ExcelFileSpec As String) As Boolean
        Dim str As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=""Excel 8.0;HDR=YES;"""
        str = String.Format(str, ExcelFileSpec)

        Dim olecn As New OleDbConnection(str)

        Try

            If File.Exists(ExcelFileSpec) Then
                File.Delete(ExcelFileSpec)
            End If

            Dim dc As DataColumn
            Dim s As String = "("
            For Each dc In dt.Columns
                If Len(s) > 1 Then s = s & ", "
                s = s & "[" & dc.ColumnName & "] "
                If dc.DataType.ToString = "System.Int32" Then s = s & "Int" Else s = s & "varchar(255)"
            Next
            s = s & ")"

            olecn.Open()
            Dim olecom As New OleDbCommand("CREATE TABLE ALItable " & s, olecn)
            olecom.ExecuteNonQuery()

            ' 0 To 10 is inclusive, so 11 rows are written. Integer columns get the row index, for
            ' example 0 in the first row and 10 in the last.
            For i As Integer = 0 To 10
                olecom.CommandText = "INSERT INTO ALItable VALUES ("
                For Each dc In dt.Columns
                    If dc.DataType.ToString = "System.Int32" Then
                        olecom.CommandText &= i.ToString & ","
                    Else
                        ' In SQL this is the text " " (a single space in double quotes), which Jet
                        ' accepts as a string literal for each text column.
                        olecom.CommandText &= """ "","
                    End If
                Next
                If olecom.CommandText.EndsWith(",") Then olecom.CommandText = olecom.CommandText.TrimEnd(",")
                olecom.CommandText &= ")"
                olecom.ExecuteNonQuery()
            Next

            olecn.Close()

            Return True

        Catch ex As Exception
            HandleError(ex, EGO, "CreateExcelTemplate")
            olecn.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a workbook with a CallType worksheet shaped after DS.Tables("CallType") and a fixed
    ''' one-column UnitName worksheet, then fills both with sample rows.
    ''' </summary>
    Public Shared Function CreateTypesAndUnitsTemplate(ByRef DS As DataSet, ExcelFileSpec As String) As Boolean
        Dim str As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=""Excel 8.0;HDR=YES;"""
        str = String.Format(str, ExcelFileSpec)

        Dim olecn As New OleDbConnection(str)

        Try

            If File.Exists(ExcelFileSpec) Then
                File.Delete(ExcelFileSpec)
            End If

            Dim dc As DataColumn
            Dim s As String = "("

            For Each dc In DS.Tables("CallType").Columns
                If Len(s) > 1 Then s = s & ", "
                s = s & "[" & dc.ColumnName & "] "
                If dc.DataType.ToString = "System.Int32" Then s = s & "Int" Else s = s & "varchar(255)"
            Next
            s = s & ")"

            olecn.Open()
            Dim olecom As New OleDbCommand("CREATE TABLE CallType " & s, olecn)
            olecom.ExecuteNonQuery()

            ' These inserts give three values with no column list, so they only fit a CallType
            ' table with exactly three columns, such as the Code, Priority and Description table
            ' made by GetIniSection.
            olecom.CommandText = "INSERT INTO CallType VALUES (1010, 0, 'Call type one description.')"
            olecom.ExecuteNonQuery()

            olecom.CommandText = "INSERT INTO CallType VALUES (1011, 0, 'Call type two description.')"
            olecom.ExecuteNonQuery()

            ' The UnitName schema is fixed here instead of being taken from DS.
            olecom.CommandText = "CREATE TABLE UnitName (UnitName varchar(255))"
            olecom.ExecuteNonQuery()
            ' Writes four rows, "Unit name 1" through "Unit name 4".
            For i As Integer = 1 To 4
                olecom.CommandText = "INSERT INTO UnitName VALUES ('Unit name " & i.ToString & "')"
                olecom.ExecuteNonQuery()
            Next

            olecn.Close()

            Return True

        Catch ex As Exception
            HandleError(ex, EGO, "CreateExcelTemplate")
            olecn.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes both the CallType and UnitName tables of ds as two worksheets of one new workbook. rv
    ''' stays False unless every step before it finished.
    ''' </summary>
    Public Shared Function TypesAndUnitsToExcel(ByRef ds As DataSet, ExcelFileSpec As String) As Boolean
        Dim rv As Boolean = False
        Dim str As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=""Excel 8.0;HDR=YES;"""
        str = String.Format(str, ExcelFileSpec)

        Dim olecn As New OleDbConnection(str)

        Try

            If File.Exists(ExcelFileSpec) Then
                File.Delete(ExcelFileSpec)
            End If

            Dim dc As DataColumn
            Dim s As String

            ' ds must hold a table named CallType; otherwise dt is Nothing and the column loop
            ' throws into the Catch.
            Dim dt As DataTable = ds.Tables("CallType")

            s = "("
            For Each dc In dt.Columns
                If Len(s) > 1 Then s = s & ", "
                s = s & "[" & dc.ColumnName & "] "
                If dc.DataType.ToString = "System.Int32" Then s = s & "Int" Else s = s & "varchar(255)"
            Next
            s = s & ")"

            olecn.Open()
            Dim olecom As New OleDbCommand("CREATE TABLE CallType " & s, olecn)
            olecom.ExecuteNonQuery()
            Dim row As DataRow
            ' Each row is inserted with the same per-row rebuild and positional binding as in
            ' PutExcelData.
            For Each row In dt.Rows
                olecom.CommandText = "INSERT INTO CallType VALUES ("
                olecom.Parameters.Clear()
                For Each dc In dt.Columns
                    If dc.DataType.ToString = "System.Int32" Then
                        olecom.CommandText &= "?,"
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName))
                    Else
                        olecom.CommandText &= "?,"
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName).ToString)
                    End If
                Next
                If olecom.CommandText.EndsWith(",") Then olecom.CommandText = olecom.CommandText.TrimEnd(",")
                olecom.CommandText &= ")"
                olecom.ExecuteNonQuery()
            Next

            ' The same schema and insert steps are repeated for UnitName on the same open
            ' connection, so both sheets land in one workbook.
            dt = ds.Tables("UnitName")

            s = "("
            For Each dc In dt.Columns
                If Len(s) > 1 Then s = s & ", "
                s = s & "[" & dc.ColumnName & "] "
                If dc.DataType.ToString = "System.Int32" Then s = s & "Int" Else s = s & "varchar(255)"
            Next
            s = s & ")"

            ' A new command is created for the second sheet; it still uses the one open
            ' connection.
            olecom = New OleDbCommand("CREATE TABLE UnitName " & s, olecn)
            olecom.ExecuteNonQuery()

            For Each row In dt.Rows
                olecom.CommandText = "INSERT INTO UnitName VALUES ("
                olecom.Parameters.Clear()
                For Each dc In dt.Columns
                    If dc.DataType.ToString = "System.Int32" Then
                        olecom.CommandText &= "?,"
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName))
                    Else
                        olecom.CommandText &= "?,"
                        olecom.Parameters.AddWithValue("?", row(dc.ColumnName).ToString)
                    End If
                Next
                If olecom.CommandText.EndsWith(",") Then olecom.CommandText = olecom.CommandText.TrimEnd(",")
                olecom.CommandText &= ")"
                olecom.ExecuteNonQuery()
            Next

            olecn.Close()

            rv = True

        Catch ex As Exception
            HandleError(ex, EGO, "TypesAndUnitsToExcel")
            olecn.Close()
        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Loads table ALItable from an Access database and records the file path and connection string
    ''' in the shared fields for UpdateAccess. On error it still returns ds, which is empty or
    ''' partly filled, never Nothing.
    ''' </summary>
    Public Shared Function GetAccessData(FileSpec As String) As DataSet
        Dim ds As New DataSet
        Try
            ' Assigned before connecting, so the shared fields change even if the load then fails.
            AccessFileSpec = FileSpec

            Dim cnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};User Id=admin;Password=;"
            cnStr = String.Format(cnStr, AccessFileSpec)
            AccessCnString = cnStr
            Dim adp As New OleDbDataAdapter("SELECT * from ALItable", cnStr)
            ' Fill names the result "Table", and UpdateAccess later writes from ds.Tables(0).
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            HandleError(ex, EGO, "GetAccessData")
            Return ds
        End Try
    End Function

    ''' <summary>
    ''' Reads the CallType worksheet, whether or not it has a header row, and on success replaces
    ''' IniData with a new set holding the cleaned CallType table plus a copy of the current
    ''' UnitName table. On any problem IniData is left as it was.
    ''' </summary>
    Public Shared Sub GetCallTypesFromExcel(FileSpec As String, ByRef IniData As DataSet)
        Try
            Dim Q As String = Chr(34)
            Dim cnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=" & Q & _
                                "Excel 8.0;HDR=Yes;IMEX=1" & Q
            Dim excel2007 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=" & Q & _
                                "Excel 12.0;HDR=Yes" & Q
            cnStr = String.Format(cnStr, FileSpec)

            ' Files ending in XLSX, in any case, use the ACE provider with the Excel 12.0 format;
            ' all other files use Jet with Excel 8.0.
            If FileSpec.EndsWith("XLSX", StringComparison.CurrentCultureIgnoreCase) Then
                cnStr = String.Format(excel2007, FileSpec)
            End If

            Dim da As New OleDbDataAdapter("SELECT * from [CallType$]", cnStr)
            Dim ds As New DataSet
            da.Fill(ds)
            If ds.Tables.Count > 0 Then
                ' Fewer than three columns ends the import here with IniData unchanged.
                If ds.Tables(0).Columns.Count < 3 Then
                    MessageBox.Show("The Excel has " & ds.Tables(0).Columns.Count.ToString & " columns when 3 are expected.")
                    Return
                End If
                ' The three columns must be Code, Priority, Description ONLY those three.
                If ((Not ds.Tables(0).Columns(0).ColumnName = "Code") Or _
                    (Not ds.Tables(0).Columns(1).ColumnName = "Priority") Or _
                    (Not ds.Tables(0).Columns(2).ColumnName = "Description")) Then
                    ' Maybe there is no first ROW of column names.
                    ' In this case, re-fill the data with no header row.
                    cnStr = Replace(cnStr, "HDR=Yes", "HDR=No")
                    ' With HDR=No the driver names the columns itself and the first sheet row
                    ' becomes data, so the renames below give both cases the same column names.
                    ' Under Option Compare Text the header test ignores case, so a header of
                    ' "code" is accepted.
                    da = New OleDbDataAdapter("SELECT * from [CallType$]", cnStr)
                    ds = New DataSet
                    da.Fill(ds)
                End If
                ' Only the first three columns are renamed; any further columns are kept in the
                ' table.
                ds.Tables(0).Columns(0).ColumnName = "Code"
                ds.Tables(0).Columns(1).ColumnName = "Priority"
                ds.Tables(0).Columns(2).ColumnName = "Description"
                ds.Tables(0).TableName = "CallType"
                ' Make sure all rows are populated. Delete rows
                ' where all three columns are empty.
                Dim dr As DataRow
                ' Delete only marks these filled rows as deleted without removing them, so the For
                ' Each can keep going. The AcceptChanges after the loop is what removes them. A
                ' DBNull cell gives an empty string from ToString, so blank cells count as empty.
                For Each dr In ds.Tables(0).Rows
                    If (String.IsNullOrEmpty(dr("Code").ToString) And _
                        String.IsNullOrEmpty(dr("Priority").ToString) And _
                        String.IsNullOrEmpty(dr("Description").ToString)) Then
                        dr.Delete()
                    End If
                Next
                ds.AcceptChanges()
                ' Add the existing unit name table to the new CallType
                ' table so we save units in the ini file.
                ds.Tables.Add(IniData.Tables("UnitName").Copy)
                ' The copy is needed because a DataTable can belong to only one DataSet. IniData
                ' must already hold a UnitName table, or the lookup returns Nothing and Copy
                ' throws into the Catch.
                ds.AcceptChanges()
                ' IniData is replaced only at this point, so any earlier failure leaves the
                ' caller's set untouched.
                IniData = ds
            Else
                MessageBox.Show("The Excel data is not organized correctly.")
            End If

        Catch ex As Exception
            HandleError(ex, EGO, "GetCallTypesFromExcel")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the UnitName worksheet, keeps only its first column, and drops blank rows. On success
    ''' it replaces IniData with a new set holding that table plus a copy of the current CallType
    ''' table.
    ''' </summary>
    Public Shared Sub GetUnitsFromExcel(FileSpec As String, ByRef IniData As DataSet)
        Try

            Dim delRow As Boolean = False

            Dim Q As String = Chr(34)
            Dim cnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=" & Q & _
                                "Excel 8.0;HDR=Yes;IMEX=1" & Q
            Dim excel2007 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties=" & Q & _
                                "Excel 12.0;HDR=Yes" & Q

            cnStr = String.Format(cnStr, FileSpec)

            ' Provider selection follows the same XLSX rule as GetCallTypesFromExcel.
            If FileSpec.EndsWith("XLSX", StringComparison.CurrentCultureIgnoreCase) Then
                cnStr = String.Format(excel2007, FileSpec)
            End If


            Dim da As New OleDbDataAdapter("SELECT * from [UnitName$]", cnStr)
            Dim ds As New DataSet
            da.Fill(ds)
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Columns.Count = 0 Then
                    MessageBox.Show("The Excel data has no columns when 1 is expected.")
                    Return
                End If
                ' The column must be UnitName.
                If Not ds.Tables(0).Columns(0).ColumnName = "UnitName" Then
                    ' Maybe there is no first ROW of column names.
                    ' In this case, re-fill the data with no header row.
                    cnStr = Replace(cnStr, "HDR=Yes", "HDR=No")
                    da = New OleDbDataAdapter("SELECT * from [UnitName$]", cnStr)
                    ds = New DataSet
                    da.Fill(ds)
                End If
                ' The first column gets the expected name whether the sheet had a header row or
                ' the driver named it under HDR=No.
                ds.Tables(0).TableName = "UnitName"
                ds.Tables(0).Columns(0).ColumnName = "UnitName"
                If ds.Tables(0).Columns.Count > 1 Then
                    Dim i As Integer
                    ' Columns are removed from the last index down so the remaining indexes stay
                    ' valid; with three columns, index 2 is removed and then index 1.
                    For i = ds.Tables(0).Columns.Count - 1 To 1 Step -1
                        ds.Tables(0).Columns.RemoveAt(i)
                    Next
                End If
                ' Make sure all rows are populated. Delete rows
                ' where the unit name is empty.
                Dim dr As DataRow
                For Each dr In ds.Tables(0).Rows
                    delRow = False
                    ' A blank cell comes back as DBNull; the string test below also covers cells
                    ' whose text is empty.
                    If IsDBNull(dr(0)) Then delRow = True
                    If IsNothing(dr(0)) Then delRow = True
                    If Not delRow Then
                        If String.IsNullOrEmpty(dr(0).ToString) Then delRow = True

                    End If
                    ' This only marks the row; the table's AcceptChanges after the loop removes
                    ' the marked rows.
                    If delRow Then dr.Delete()

                Next
                ds.Tables(0).AcceptChanges()
                ' Add the existing CallType table to the new UnitName
                ' table so we save call types in the ini file.
                ds.Tables.Add(IniData.Tables("CallType").Copy)

                ' IniData must already hold a CallType table for the Copy above to work; otherwise
                ' the exception goes to the Catch and IniData is kept.
                IniData = ds
            Else
                MessageBox.Show("The Excel data is not organized dorrectly.")
            End If

        Catch ex As Exception
            ' A missing worksheet produces an error message that names UnitName$, which is matched
            ' here to give a specific hint.
            If ex.Message.Contains("UnitName$") Then
                MessageBox.Show("The Excel file must contain a WORKSHEET named UnitName.")
            Else
                HandleError(ex, EGO, "GetUnitsFromExcel")
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reads only the lines from [IncidentCardConfiguration] up to [HostNameConfiguration] and
    ''' stops at the latter. IniData must not already hold CallType or UnitName tables, or the Add
    ''' calls throw, so each load hands it a fresh DataSet.
    ''' </summary>
    Public Shared Sub GetIniSection(FileSpec As String, ByRef IniData As DataSet)
        Try

            Dim sr As StreamReader
            Dim Dt As DataTable
            Dim Incident As Boolean
            Dim ln As String
            Dim ss() As String

            ' Create two data tables.
            ' One to hold call type and reason information.
            ' and one for units.
            Dt = New DataTable("CallType")
            Dim Dt2 As New DataTable("UnitName")

            ln = "zzz"
            Incident = False

            ' Columns are added without a type, so every value is stored as a string.
            Dt.Columns.Add("Code")
            Dt.Columns.Add("Priority")
            Dt.Columns.Add("Description")
            Dt2.Columns.Add("UnitName")

            ' lastCode holds the key prefix of the group being collected. With CallType1Code=1010,
            ' CallType1Priority=0 and CallType1Description=Fire, the first Code line only starts
            ' the group; the row (1010, 0, Fire) is added when CallType2Code starts the next
            ' group, or after the loop.
            Dim lastCode As String = ""
            Dim thisCode As String = ""
            Dim code As String = ""
            Dim pri As String = ""
            Dim desc As String = ""

            ' Loop through the file in Incident Card section and find all Call Types.
            sr = File.OpenText(FileSpec)
            While sr.EndOfStream = False
                ln = sr.ReadLine
                ' Under Option Compare Text the header comparison ignores case, but the whole line
                ' must match, with no extra spaces.
                If ln = "[IncidentCardConfiguration]" Then Incident = True
                If ln = "[HostNameConfiguration]" Then
                    Incident = False
                    Exit While
                End If
                If Incident Then
                    ' Only lines with exactly one = are used, so a value that itself contains = is
                    ' skipped entirely.
                    ss = ln.Split("=")
                    If ss.Length = 2 Then
                        ' StartsWith and EndsWith here are case-sensitive. Priority and
                        ' Description keys update the current group whatever their number, so they
                        ' must come after their group's Code key.
                        If ss(0).StartsWith("CallType") Then
                            If ss(0).EndsWith("Code") Then
                                ' Replace removes every "Code" in the key, so CallType1Code
                                ' becomes CallType1, the group key.
                                thisCode = Replace(ss(0), "Code", "")
                                If Not thisCode = lastCode Then
                                    If Not lastCode = "" Then Dt.Rows.Add(code, pri, desc)
                                    lastCode = thisCode
                                    code = ss(1)
                                    ' Priority and Description are reset so a group that lacks
                                    ' them does not inherit the previous group's values.
                                    pri = ""
                                    desc = ""
                                End If
                            ElseIf ss(0).EndsWith("Priority") Then
                                pri = ss(1)
                            ElseIf ss(0).EndsWith("Description") Then
                                desc = ss(1)
                            End If
                        End If

                        ' Every key starting with Unit in the section adds its value as one unit
                        ' name, in file order.
                        If ss(0).StartsWith("Unit") Then
                            Dt2.Rows.Add(ss(1))
                        End If
                    End If
                End If
            End While

            ' The last group has no next Code key to store it, so it is stored here.
            If Not lastCode = "" Then Dt.Rows.Add(code, pri, desc)
            ' Clean up. Close and dispose of the StreamReader.
            ' Add the tables to the data set.
            sr.Close()
            sr.Dispose()
            ' The tables are added only after the whole file has been read, so a read error leaves
            ' IniData unchanged.
            IniData.Tables.Add(Dt)
            IniData.Tables.Add(Dt2)

        Catch ex As Exception
            HandleError(ex, EGO, "GetIniSection")
        End Try

    End Sub

    ''' <summary>
    ''' Copies the source file over any existing target. A missing source shows a message, and no
    ''' exception leaves this method.
    ''' </summary>
    Public Shared Sub BackupFile(FromFileSpec As String, ToFileSpec As String)
        Try

            If File.Exists(FromFileSpec) Then
                File.Copy(FromFileSpec, ToFileSpec, True)
            Else
                MessageBox.Show("Could not find file " & FromFileSpec & " to back it up.")
            End If
        Catch ex As Exception
            HandleError(ex, EGO, "BackupFile " & FromFileSpec & " to " & ToFileSpec)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the exception text with ModuleName and Routine joined with no separator, which is why
    ''' EGO ends with a dot. If building or showing that message fails, a shorter fallback message
    ''' is shown instead.
    ''' </summary>
    Public Shared Sub HandleError(TheErr As Exception, ModuleName As String, Routine As String)
        Try
            MessageBox.Show("Error: " & TheErr.Message & vbCrLf & "in " & ModuleName & Routine)
        Catch ex As Exception
            MessageBox.Show("Error: " & TheErr.Message & vbCrLf & "in Utility.HandleError")
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the pending changes of ds.Tables(0) back to Access. ZipCode is neither inserted
    ''' nor updated. secBreak tags the stage in the error text, for example "UpdateAccess C". After
    ''' an error is shown, nothing is written and the error goes on to the caller.
    ''' </summary>
    Public Shared Sub UpdateAccess(ByRef ds As DataSet)
        ' Advanced at each stage so the error message shows how far the method got.
        Dim secBreak As String = "A"
        ' Starts as Nothing so the Finally block can tell whether a command was ever created.
        Dim cm As OleDbCommand = Nothing
        Try

            Dim dtChanges As DataTable
            Dim dr As DataRow

            ' Look for any changes in the data.
            Dim sqlUpdate As String = "UPDATE ALItable SET PhoneNo = ?, [Name] = ?, Address = ?, Town = ?, PhoneClass = ?, Latitude = ?, [Longitude] = ? WHERE ALIno=?;"
            ' Parameters are bound by position, so they must be added in the same order as this
            ' column list.
            Dim sqlInsert As String = "INSERT INTO ALItable (Alino, PhoneNo, Name, Address, Town, PhoneClass, Latitude, [Longitude]) VALUES (?, ?, ?, ?, ?, ?, ?, ?)"
            ' DELETE * is the Access SQL form of a delete statement.
            Dim sqlDelete As String = "DELETE * FROM ALItable WHERE ALIno=?;"

            ' Create the Command object
            cm = New OleDbCommand
            ' AccessCnString comes from GetAccessData; if that has not run, it is Nothing and Open
            ' fails into the Catch.
            cm.Connection = New OleDbConnection(AccessCnString)
            cm.CommandType = CommandType.Text

            ' Open command object's connection 
            cm.Connection.Open()
            ' All the changes are written in one transaction. Without the Commit below, closing
            ' the connection rolls them back, so an error part way leaves the table as it was.
            cm.Transaction = cm.Connection.BeginTransaction

            secBreak = "B"

            ' Returns a copy holding only the Added, Modified and Deleted rows, or Nothing when
            ' there are none. The rows in ds keep their pending state, since AcceptChanges is not
            ' called here.
            dtChanges = ds.Tables(0).GetChanges

            secBreak = "C"

            ' Returning here still runs the Finally block, which closes the connection and drops
            ' the empty transaction.
            If dtChanges Is Nothing Then Return

            ' Loop through the delta and sort the changes
            For Each dr In dtChanges.Rows
                ' A Deleted row's values cannot be read, so the blank-filling is skipped for it.
                If Not dr.RowState = DataRowState.Deleted Then
                    ' Empty text, including DBNull, is written as a single space. This edits only
                    ' the change copy, and an Added or Modified row keeps its state.
                    If dr("PhoneNo").ToString.Length = 0 Then
                        dr("PhoneNo") = " "
                    End If
                    If dr("Name").ToString.Length = 0 Then
                        dr("Name") = " "
                    End If
                    If dr("Address").ToString.Length = 0 Then
                        dr("Address") = " "
                    End If
                    If dr("Town").ToString.Length = 0 Then
                        dr("Town") = " "
                    End If
                End If

                cm.Parameters.Clear()
                Select Case dr.RowState
                    Case DataRowState.Added
                        cm.CommandText = sqlInsert
                        cm.Parameters.AddWithValue("?", dr("AliNo"))
                        cm.Parameters.AddWithValue("?", dr("PhoneNo").ToString)
                        cm.Parameters.AddWithValue("?", dr("Name").ToString)
                        cm.Parameters.AddWithValue("?", dr("Address").ToString)
                        cm.Parameters.AddWithValue("?", dr("Town").ToString)
                        cm.Parameters.AddWithValue("?", dr("PhoneClass").ToString)
                        cm.Parameters.AddWithValue("?", dr("Latitude").ToString)
                        cm.Parameters.AddWithValue("?", dr("Longitude").ToString)
                        cm.ExecuteNonQuery()
                    Case DataRowState.Deleted
                        ' The RejectChanges method will bring the deleted row 
                        ' back into scope. This enables us to access the data 
                        ' in the row.
                        dr.RejectChanges()
                        ' After RejectChanges the row holds its original values, so the delete
                        ' uses the AliNo that the database has.
                        cm.CommandText = sqlDelete
                        cm.Parameters.AddWithValue("?", dr("AliNo"))
                        cm.ExecuteNonQuery()
                    Case DataRowState.Modified
                        cm.CommandText = sqlUpdate
                        cm.Parameters.AddWithValue("?", dr("PhoneNo").ToString)
                        cm.Parameters.AddWithValue("?", dr("Name").ToString)
                        cm.Parameters.AddWithValue("?", dr("Address").ToString)
                        cm.Parameters.AddWithValue("?", dr("Town").ToString)
                        cm.Parameters.AddWithValue("?", dr("PhoneClass").ToString)
                        cm.Parameters.AddWithValue("?", dr("Latitude").ToString)
                        cm.Parameters.AddWithValue("?", dr("Longitude").ToString)
                        ' AliNo is bound last to fill the WHERE placeholder, and it uses the row's
                        ' current value.
                        cm.Parameters.AddWithValue("?", dr("AliNo"))
                        cm.ExecuteNonQuery()
                End Select
            Next

            secBreak = "D"

            ' Only reached after every change has executed, so the database gets either all of the
            ' changes or none.
            cm.Transaction.Commit()
            ' Close the connection and dispose of the command object.
            cm.Connection.Close()
            cm.Dispose()

        Catch ex As Exception
            ' secBreak tells which stage failed. The inner exception and stack trace are shown
            ' before the error is rethrown.
            HandleError(ex, EGO, "UpdateAccess " & secBreak)
            If Not ex.InnerException Is Nothing Then
                MsgBox(ex.InnerException)
            End If
            MsgBox(ex.StackTrace)
            ' The caller must not go on as if the changes were saved.
            Throw
        Finally
            ' Runs on every path, including the early Return and the rethrow, so the connection is
            ' always closed and any uncommitted transaction is dropped.
            If cm IsNot Nothing AndAlso cm.Connection IsNot Nothing Then cm.Connection.Close()
        End Try
    End Sub

End Class
