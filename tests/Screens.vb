Imports System.Reflection
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's screens as a user would: a data folder of its own for each test, the
''' forms opened from the start menu, and the message boxes and file dialogs they show, answered
''' from a timer so that the click returns.
''' </summary>
Public Module Screens
    Public Function NewDataFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        Utility.DefaultPath = folder
        Utility.AccessFileSpec = ""
        Return folder
    End Function

    ''' <summary>
    ''' Opens the start menu, as the program does, and clicks the button that opens a screen.
    ''' Forms left open by an earlier test are closed first.
    ''' </summary>
    Public Function OpenScreen(button As String, screen As String, ParamArray expected As String()) As Form
        CloseForms()
        Dim menu As Form = New Switch()
        menu.Show()
        Click(menu, button, expected)
        Return Application.OpenForms(screen)
    End Function

    Public Sub CloseForms()
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            open.Close()
        Next
    End Sub

    Public Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls(name), T)
    End Function

    ''' <summary>
    ''' Runs action; a file dialog it opens is given file and accepted, and each message box is
    ''' closed. Returns the message boxes' texts.
    ''' </summary>
    Public Function Messages(action As Action, Optional file As String = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If box.GetType().Name = "MessageBoxForm" Then
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    ElseIf box.GetType().Name = "DialogForm" AndAlso box.Visible AndAlso file IsNot Nothing Then
                        box.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                        file = Nothing
                        box.AcceptButton.PerformClick()
                    End If
                Next
            End Sub
        closer.Start()
        action()
        closer.Stop()
        Return texts
    End Function

    Public Sub Click(form As Form, button As String, ParamArray expected As String())
        Assert.Equal(expected, Messages(Sub() Ctl(Of Button)(form, button).PerformClick()))
    End Sub

    ''' <summary>Clicks a button that opens a file dialog, and chooses file in it.</summary>
    Public Sub ClickChoosing(form As Form, button As String, file As String, ParamArray expected As String())
        Assert.Equal(expected, Messages(Sub() Ctl(Of Button)(form, button).PerformClick(), file))
    End Sub

    ''' <summary>Makes ali.mdb from stubs/ali.sql, with the given rows of nine values.</summary>
    Public Function MakeDatabase(folder As String, ParamArray rows As Object()()) As String
        Dim file As String = folder & "ali.mdb"
        Using cn As New SqliteConnection("Data Source=" & file)
            cn.Open()
            Sql(cn, IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ali.sql")))
            For Each row As Object() In rows
                Sql(cn, "INSERT INTO ALItable VALUES (?,?,?,?,?,?,?,?,?)", row)
            Next
        End Using
        Return file
    End Function

    ''' <summary>The table's rows, ordered by AliNo, each as "AliNo|PhoneNo|Name|...".</summary>
    Public Function ReadDatabase(file As String) As List(Of String)
        Dim rows As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & file)
            cn.Open()
            Using reader As IDataReader = New SqliteCommand("SELECT * FROM ALItable ORDER BY AliNo", cn).ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    rows.Add(String.Join("|", values))
                End While
            End Using
        End Using
        Return rows
    End Function

    Private Sub Sql(cn As SqliteConnection, text As String, ParamArray values As Object())
        Using cmd As New SqliteCommand(text, cn)
            For Each value As Object In values
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Writes a workbook, .xlsx or .xls by the file's name, one sheet per name and rows pair.</summary>
    Public Sub MakeWorkbook(file As String, ParamArray sheets As Object())
        Dim book As NPOI.SS.UserModel.IWorkbook
        If file.EndsWith(".xlsx") Then book = New NPOI.XSSF.UserModel.XSSFWorkbook() Else book = New NPOI.HSSF.UserModel.HSSFWorkbook()
        For s As Integer = 0 To sheets.Length - 1 Step 2
            Dim target As NPOI.SS.UserModel.ISheet = book.CreateSheet(CStr(sheets(s)))
            Dim rows As Object()() = CType(sheets(s + 1), Object()())
            For r As Integer = 0 To rows.Length - 1
                Dim row As NPOI.SS.UserModel.IRow = target.CreateRow(r)
                For c As Integer = 0 To rows(r).Length - 1
                    If TypeOf rows(r)(c) Is Integer Then row.CreateCell(c).SetCellValue(CInt(rows(r)(c))) Else row.CreateCell(c).SetCellValue(CStr(rows(r)(c)))
                Next
            Next
        Next
        Using stream As FileStream = IO.File.Create(file)
            book.Write(stream)
        End Using
    End Sub

    ''' <summary>The sheet's rows, header included, each as "cell|cell|...".</summary>
    Public Function ReadWorkbook(file As String, sheet As String) As List(Of String)
        Dim rows As New List(Of String)
        Using stream As FileStream = IO.File.OpenRead(file)
            Dim source As NPOI.SS.UserModel.ISheet = NPOI.SS.UserModel.WorkbookFactory.Create(stream).GetSheet(sheet)
            For r As Integer = 0 To source.LastRowNum
                rows.Add(String.Join("|", source.GetRow(r).Cells.Select(Function(cell) cell.ToString())))
            Next
        End Using
        Return rows
    End Function

    ''' <summary>A grid's rows, each as "cell|cell|...".</summary>
    Public Function GridRows(grid As DataGridView) As List(Of String)
        Return CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(row) String.Join("|", row.ItemArray)).ToList()
    End Function
End Module
