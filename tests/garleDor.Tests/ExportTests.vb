Imports System.Data
Imports System.Threading.Tasks
Imports garleDor.Tools

Public Class ExportTests

    ''' <summary>
    ''' Quotes holds a DBNull in Last, which Cells renders as an empty string, so each exporter is
    ''' also checked on a missing value.
    ''' </summary>
    Private Shared Function TwoTables() As DataSet
        Dim d As New DataSet("Book")
        Dim q As DataTable = d.Tables.Add("Quotes")
        q.Columns.Add("Symbol") : q.Columns.Add("Last", GetType(Integer))
        q.Rows.Add("SPY", 512) : q.Rows.Add("QQQ", DBNull.Value)
        Dim o As DataTable = d.Tables.Add("Orders")
        o.Columns.Add("Id", GetType(Integer)) : o.Columns.Add("Side") : o.Columns.Add("Qty", GetType(Integer))
        o.Rows.Add(1, "Buy", 100) : o.Rows.Add(2, "Sell", 50) : o.Rows.Add(3, "Buy", 10)
        Return d
    End Function

    ''' <summary>Header and rows of a table as text, cell for cell.</summary>
    Private Shared Function Cells(t As DataTable) As String()()
        ' Row 0 is the column names; each later row converts every cell with Convert.ToString,
        ' giving "" for DBNull.
        Dim rows As New List(Of String()) From {t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray}
        rows.AddRange(t.Rows.Cast(Of DataRow).Select(Function(r) r.ItemArray.Select(Function(v) Convert.ToString(v)).ToArray))
        Return rows.ToArray
    End Function

    ''' <summary>Exports on another thread: a failure that ends in a message box fails the test instead of hanging it.</summary>
    Private Shared Function Written(d As DataSet, f As Export.ExportFormats) As String
        ' A new GUID-named file in the temp folder, with the extension the format reports.
        Dim p As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "." & Export.GetExtension(f))
        ' Run on a pool thread: Wait(60000) returning False means the export blocked, as it does
        ' while a message box is open.
        Dim job = Task.Run(Function() Export.ExportData(d, p, f))
        Assert.True(job.Wait(60000), "export showed a message")
        Assert.False(job.Result.CancelOrFailed)
        Return p
    End Function

    <Fact>
    Public Sub CsvWritesTheFirstTable()
        Dim d As DataSet = TwoTables()
        ' Only Quotes is expected in the file, header first; the row "QQQ," splits into "QQQ" and
        ' "" to match the DBNull cell.
        Dim lines As String()() = File.ReadAllLines(Written(d, Export.ExportFormats.CSV_Comma_Delimited)).Select(Function(l) l.Split(","c)).ToArray
        Assert.Equal(Cells(d.Tables("Quotes")), lines)
        ' A table of the set is written itself; a value with the delimiter or a quote is quoted.
        d.Tables("Orders").Rows.Add(4, "Buy, ""at open""", 5)
        Dim p As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
        Assert.False(Export.ExportData(d.Tables("Orders"), p, Export.ExportFormats.CSV_Comma_Delimited).CancelOrFailed)
        ' The cell Buy, "at open" is expected as "Buy, ""at open""": wrapped in quotes because of
        ' the comma, with each inner quote doubled.
        Assert.Equal({"Id,Side,Qty", "1,Buy,100", "2,Sell,50", "3,Buy,10", "4,""Buy, """"at open"""""",5"}, File.ReadAllLines(p))
    End Sub

    <Fact>
    Public Sub XmlWritesEveryTable()
        Dim d As DataSet = TwoTables()
        Dim back As New DataSet()
        ' Both tables are expected back by name, with the same header and cell text.
        back.ReadXml(Written(d, Export.ExportFormats.XML))
        Assert.Equal(Cells(d.Tables("Quotes")), Cells(back.Tables("Quotes")))
        Assert.Equal(Cells(d.Tables("Orders")), Cells(back.Tables("Orders")))
    End Sub

    <Fact>
    Public Sub ExcelWritesEveryTableToItsSheet()
        Dim d As DataSet = TwoTables()
        ' The stand-in's file: a line "[sheet name]" and then the sheet's rows, cells separated by tabs.
        Dim sheets As New Dictionary(Of String, List(Of String()))
        Dim sheet As List(Of String()) = Nothing
        For Each l In File.ReadAllLines(Written(d, Export.ExportFormats.Excel))
            ' A "[Quotes]" line opens a new list keyed "Quotes"; each later line is a row split on
            ' tabs into the list opened last.
            If l.StartsWith("[") Then sheet = New List(Of String()) : sheets.Add(l.Trim("["c, "]"c), sheet) Else sheet.Add(l.Split(ControlChars.Tab))
        Next
        Assert.Equal(Cells(d.Tables("Quotes")), sheets("Quotes").ToArray)
        Assert.Equal(Cells(d.Tables("Orders")), sheets("Orders").ToArray)
    End Sub

    <Fact>
    Public Sub ExcelExportFailsOnASheetNameExcelRefuses()
        Dim d As DataSet = TwoTables()
        ' Excel does not allow "/" in a sheet name, so this export is expected to fail.
        d.Tables("Orders").TableName = "Orders/Fills"
        Dim job = Task.Run(Function() Export.ExportData(d, Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx"), Export.ExportFormats.Excel))
        ' The failure ends in a message box: it is closed once it is shown.
        Assert.True(Threading.SpinWait.SpinUntil(Function() Windows.Forms.Application.OpenForms.Count > 0, 60000), "no message shown")
        ' The message box is taken to be the only open form.
        Dim box = Windows.Forms.Application.OpenForms(0)
        ' Invoke runs Close on the thread that owns the box, the only thread allowed to touch it;
        ' closing it lets the export return.
        box.Invoke(Sub() box.Close())
        Assert.True(job.Wait(60000))
        Assert.True(job.Result.CancelOrFailed)
    End Sub

    <Fact>
    Public Sub TableOutsideADataSetIsWrittenAndEmptyTablesOrBadPathsFail()
        ' Copy yields a table outside any DataSet, with the same columns and rows.
        Dim t As DataTable = TwoTables().Tables("Orders").Copy()
        Dim p As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
        Assert.False(Export.ExportData(t, p, Export.ExportFormats.CSV_TAB_Delimited).CancelOrFailed)
        Assert.Equal(Cells(t), File.ReadAllLines(p).Select(Function(l) l.Split(ControlChars.Tab)).ToArray)
        ' Clone copies the columns but no rows; the empty table is expected to fail and leave no
        ' file behind.
        Assert.True(Export.ExportData(t.Clone(), p & ".2", Export.ExportFormats.CSV_TAB_Delimited).CancelOrFailed)
        Assert.False(File.Exists(p & ".2"))
        ' p is now an existing file, so a path beneath it cannot be created and the export must
        ' report failure.
        Assert.True(Export.ExportData(t, Path.Combine(p, "in-a-file.csv"), Export.ExportFormats.CSV_Comma_Delimited).CancelOrFailed)
    End Sub

End Class
