' Stand-in for the Jet 4.0 and ACE 12.0 OLE DB providers, which are Windows components. It is
' compiled into the program where the OS is not Windows and holds only the members the program
' calls. An Access database (ali.mdb) is a SQLite file reached through Mono.Data.Sqlite; an Excel
' workbook (.xls or .xlsx) is read and written with NPOI.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Data Source names the file. Extended Properties that name Excel make it a workbook, which is
    ''' loaded on Open and written on Close when a command changed it.
    ''' </summary>
    Friend Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly DataSource As String
        Friend ReadOnly Properties As String
        Friend Database As SqliteConnection
        Friend Book As IWorkbook
        Friend Changed As Boolean

        Public Sub New(connectionString As String)
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            DataSource = builder("Data Source").ToString
            If builder.ContainsKey("Extended Properties") Then Properties = builder("Extended Properties").ToString Else Properties = ""
        End Sub

        Public Sub Open()
            If Properties.Contains("Excel") Then
                If File.Exists(DataSource) Then
                    Using stream As FileStream = File.OpenRead(DataSource)
                        Book = WorkbookFactory.Create(stream)
                    End Using
                ElseIf Properties.Contains("Excel 12.0") Then
                    Book = New XSSFWorkbook()
                Else
                    Book = New HSSFWorkbook()
                End If
            Else
                Database = New SqliteConnection("Data Source=" & DataSource)
                Database.Open()
            End If
        End Sub

        Public Sub Close()
            If Book IsNot Nothing AndAlso Changed Then
                Using stream As FileStream = File.Create(DataSource)
                    Book.Write(stream)
                End Using
            End If
            Book = Nothing
            Changed = False
            If Database IsNot Nothing Then Database.Dispose()
            Database = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction With {.Transaction = Database.BeginTransaction()}
        End Function
    End Class

    ''' <summary>Closing the connection before Commit rolls the transaction back.</summary>
    Friend Class OleDbTransaction
        Friend Transaction As SqliteTransaction

        Public Sub Commit()
            Transaction.Commit()
        End Sub
    End Class

    ''' <summary>
    ''' The "?" placeholders are bound by position, so the names given to AddWithValue are not used.
    ''' </summary>
    Friend Class OleDbParameterCollection
        Inherits List(Of Object)

        Public Sub AddWithValue(name As String, value As Object)
            Add(value)
        End Sub
    End Class

    ''' <summary>
    ''' On a database the SQL goes to SQLite, with Jet's "DELETE * FROM" made "DELETE FROM". On a
    ''' workbook it takes CREATE TABLE, INSERT INTO ... VALUES and SELECT * FROM [Sheet$].
    ''' </summary>
    Friend Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public Property CommandType As CommandType
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(sql As String, cn As OleDbConnection)
            CommandText = sql
            Connection = cn
        End Sub

        Public Function ExecuteNonQuery() As Integer
            If Connection.Book Is Nothing Then
                Using command As SqliteCommand = SqliteCommandFor()
                    Return command.ExecuteNonQuery()
                End Using
            End If

            Dim create As Match = Regex.Match(CommandText, "^\s*CREATE\s+TABLE\s+\[?(\w+)\]?\s*\((.*)\)\s*$", RegexOptions.IgnoreCase)
            Dim insert As Match = Regex.Match(CommandText, "^\s*INSERT\s+INTO\s+\[?(\w+)\]?\s+VALUES\s*\((.*)\)\s*$", RegexOptions.IgnoreCase)
            Dim values As New List(Of Object)
            If create.Success Then
                ' Each definition reads "[Name] type"; its first word becomes a header cell.
                For Each definition As String In create.Groups(2).Value.Split(","c)
                    values.Add(definition.Trim.Split(" "c)(0).Trim("["c, "]"c))
                Next
                WriteRow(Connection.Book.CreateSheet(create.Groups(1).Value), 0, values)
            ElseIf insert.Success Then
                Dim sheet As ISheet = Connection.Book.GetSheet(insert.Groups(1).Value)
                If sheet Is Nothing Then Throw New Exception("The table " & insert.Groups(1).Value & " does not exist.")
                Dim parameter As Integer = 0
                For Each literal As Match In Regex.Matches(insert.Groups(2).Value, "\?|'(?:[^']|'')*'|""(?:[^""]|"""")*""|-?[\d.]+")
                    Dim token As String = literal.Value
                    If token = "?" Then
                        values.Add(Parameters(parameter))
                        parameter += 1
                    ElseIf token.StartsWith("'") OrElse token.StartsWith("""") Then
                        values.Add(token.Substring(1, token.Length - 2).Replace(token(0) & token(0), token(0)))
                    Else
                        values.Add(Double.Parse(token, Globalization.CultureInfo.InvariantCulture))
                    End If
                Next
                WriteRow(sheet, sheet.LastRowNum + 1, values)
            Else
                Throw New Exception("The workbook stand-in does not take: " & CommandText)
            End If
            Connection.Changed = True
            Return 1
        End Function

        Friend Function SqliteCommandFor() As SqliteCommand
            Dim sql As String = Regex.Replace(CommandText, "^\s*DELETE\s+\*\s+FROM", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim command As New SqliteCommand(sql, Connection.Database)
            If Transaction IsNot Nothing Then command.Transaction = Transaction.Transaction
            For Each value As Object In Parameters
                command.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return command
        End Function

        Private Shared Sub WriteRow(sheet As ISheet, index As Integer, values As List(Of Object))
            Dim row As IRow = sheet.CreateRow(index)
            For column As Integer = 0 To values.Count - 1
                Dim value As Object = values(column)
                If TypeOf value Is Integer OrElse TypeOf value Is Double Then
                    row.CreateCell(column).SetCellValue(CDbl(value))
                Else
                    row.CreateCell(column).SetCellValue(value.ToString)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads the sheet named in "SELECT * from [Sheet$]". HDR=No names the columns F1, F2, ...
        ''' IMEX=1 gives every cell as text; otherwise a column of numbers only comes back as Double.
        ''' </summary>
        Friend Function ReadSheet() As DataTable
            Dim name As String = Regex.Match(CommandText, "\[(.+)\$\]").Groups(1).Value
            Dim sheet As ISheet = Connection.Book.GetSheet(name)
            If sheet Is Nothing Then Throw New Exception("'" & name & "$' is not a valid name.")
            Dim header As Boolean = Not Connection.Properties.ToUpper.Contains("HDR=NO")
            Dim asText As Boolean = Connection.Properties.ToUpper.Contains("IMEX=1")

            Dim cells As New List(Of Object())
            Dim width As Integer = 0
            For r As Integer = 0 To sheet.LastRowNum
                Dim row As IRow = sheet.GetRow(r)
                If row IsNot Nothing Then width = Math.Max(width, CInt(row.LastCellNum))
            Next
            For r As Integer = 0 To sheet.LastRowNum
                Dim values(width - 1) As Object
                For c As Integer = 0 To width - 1
                    values(c) = CellValue(sheet.GetRow(r), c)
                Next
                cells.Add(values)
            Next

            Dim table As New DataTable("Table")
            Dim first As Integer = If(header AndAlso cells.Count > 0, 1, 0)
            For c As Integer = 0 To width - 1
                Dim columnName As String = "F" & (c + 1).ToString
                If first = 1 AndAlso Not IsDBNull(cells(0)(c)) Then columnName = cells(0)(c).ToString
                Dim numeric As Boolean = Not asText
                For r As Integer = first To cells.Count - 1
                    If Not IsDBNull(cells(r)(c)) AndAlso Not TypeOf cells(r)(c) Is Double Then numeric = False
                Next
                table.Columns.Add(columnName, If(numeric, GetType(Double), GetType(String)))
            Next
            For r As Integer = first To cells.Count - 1
                table.Rows.Add(cells(r))
            Next
            Return table
        End Function

        Private Shared Function CellValue(row As IRow, column As Integer) As Object
            If row Is Nothing OrElse row.GetCell(column) Is Nothing Then Return DBNull.Value
            Dim cell As ICell = row.GetCell(column)
            Dim kind As CellType = cell.CellType
            If kind = CellType.Formula Then kind = cell.CachedFormulaResultType
            Select Case kind
                Case CellType.Numeric
                    Return cell.NumericCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue.ToString
                Case CellType.String
                    If cell.StringCellValue <> "" Then Return cell.StringCellValue
            End Select
            Return DBNull.Value
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Fill opens its own connection. As with ADO.NET, the rows arrive Unchanged in the table named
    ''' "Table", and a second Fill into the same DataSet adds to that table.
    ''' </summary>
    Friend Class OleDbDataAdapter
        Private ReadOnly SelectCommand As OleDbCommand

        Public Sub New(selectSql As String, connectionString As String)
            SelectCommand = New OleDbCommand(selectSql, New OleDbConnection(connectionString))
        End Sub

        Public Function Fill(ds As DataSet) As Integer
            SelectCommand.Connection.Open()
            Try
                If SelectCommand.Connection.Book Is Nothing Then
                    Using command As SqliteCommand = SelectCommand.SqliteCommandFor()
                        Return New SqliteDataAdapter(command).Fill(ds)
                    End Using
                End If
                Dim table As DataTable = SelectCommand.ReadSheet()
                table.AcceptChanges()
                ds.Merge(table, False, MissingSchemaAction.Add)
                Return table.Rows.Count
            Finally
                SelectCommand.Connection.Close()
            End Try
        End Function
    End Class

End Namespace
