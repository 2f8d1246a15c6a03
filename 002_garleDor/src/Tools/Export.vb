Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Linq

Namespace Tools
''' <summary>
''' COM exposes only instance members, so ConvertTableToXMLNode is the only member callable through
''' this interface.
''' </summary>
<Serializable(),
     System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual),
     System.Runtime.InteropServices.ComVisible(True)>
Public NotInheritable Class Export


    ''' <summary>
    ''' Exports a DataTable to CSV, XLS, ... whatever, user am anything between them by showing the user the SaveFileDialog.  
    ''' </summary>
    ''' <param name="t">The DataTable object to be exported as ...</param>
    ''' <returns>An ExportArgument with results if, why and where the export was not completed or cancelled.</returns>
    Public Shared Function ExportComplete(t As DataTable) As ExportArgument
        Dim s As New System.Windows.Forms.SaveFileDialog()
        Dim f As ExportFormats
        Dim fs As String = Nothing
        [Enum].GetNames(GetType(ExportFormats)).ToList.ForEach(Sub(n)
                                                                                            ' In VB, a string compared with Nothing also equals
                                                                                            ' "". So the separator goes only between entries,
                                                                                            ' never before the first one.
                                                                                            If fs <> Nothing Then fs &= "|"
                                                                                            f = CType([Enum].Parse(GetType(ExportFormats), n), ExportFormats)
                                                                                            ' For example, this adds "CSV_Comma_Delimited File
                                                                                            ' (*.csv)|*.csv" for one member.
                                                                                            fs &= $"{n} File (*.{GetExtension(f)})|*.{GetExtension(f)}"
                                                                                        End Sub)
        s.Filter = fs
        If s.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' FilterIndex is 1-based. GetValues and GetNames both list members sorted by value, so
            ' the k-th filter entry maps to the k-th value even though the values are not
            ' contiguous (0, 3, 4, 5). For example, index 2 maps to XML.
            Dim r As ExportArgument = ExportData(t, s.FileName, [Enum].GetValues(GetType(ExportFormats))(s.FilterIndex - 1))
            s.Dispose()
            If r.CancelOrFailed Then
                MsgBox("File not saved.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "")
            Else
                MsgBox("File saved.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "")
            End If
            Return r


        Else
            s.Dispose() : s = Nothing
            Return New ExportArgument()
        End If
    End Function
    ''' <summary>
    ''' Exports a DataTable with a specified column
    ''' </summary>
    ''' <param name="t">The DataTable object to be exported as ...</param>
    ''' <param name="ColumnIndex">Index of Column which should be exported with 0 as the start index.</param>
    ''' <returns>An ExportArgument with results if, why and where the export was not completed or cancelled.</returns>
    Public Shared Function ExportComplete(t As DataTable, ColumnIndex As Integer) As ExportArgument
        If t Is Nothing OrElse t.Rows.Count = 0 Then Return New ExportArgument
        ' Works on a copy so the caller's table keeps all of its columns.
        Dim nt As DataTable = t.Copy
        ' Removes columns from last to first so that removing one does not shift the indexes still
        ' to be checked. If ColumnIndex matches no column, every column is removed.
        For i0 As Integer = t.Columns.Count - 1 To 0 Step -1
            If i0 <> ColumnIndex Then
                nt.Columns.RemoveAt(i0)
            End If
        Next
        Return Export.ExportComplete(nt)
    End Function

    ''' <summary>
    ''' Exports a DataGrid to CSV, XLS, ... whatever, user am anything between them by showing the user the SaveFileDialog.  
    ''' </summary>
    ''' <param name="g">The DataGrid, so Control to be exported.</param>
    ''' <returns>An ExportArgument with results if, why and where the export was not completed or cancelled.</returns>
    Public Shared Function ExportComplete(g As System.Windows.Controls.DataGrid) As ExportArgument
        Dim s As New System.Windows.Forms.SaveFileDialog()
        Dim f As ExportFormats
        Dim fs As String = Nothing
        [Enum].GetNames(GetType(ExportFormats)).ToList.ForEach(Sub(n)
                                                                                            If fs <> Nothing Then fs &= "|"
                                                                                            f = CType([Enum].Parse(GetType(ExportFormats), n), ExportFormats)
                                                                                            fs &= $"{n} File (*.{GetExtension(f)})|*.{GetExtension(f)}"
                                                                                        End Sub)
        s.Filter = fs
        If s.ShowDialog = System.Windows.Forms.DialogResult.OK Then


            ' put into a function and get Objects instead of datatable
            Dim o As System.Collections.IEnumerable = g.ItemsSource

            Dim t As New DataTable()

            Dim myList As New List(Of Object)
            For Each lo In o
                myList.Add(lo)
            Next


            ' An empty grid returns here without writing a file and without a message, even though
            ' the dialog has already been shown.
            If Not myList.Any Then Return New ExportArgument()
            ' Columns come from the first item's type, and every item is read by those property
            ' names.
            Dim fi As Reflection.PropertyInfo() = myList.First.GetType.GetProperties
            Dim liProps As List(Of PropertyInfo) = fi.Where(Function(p) garleDor.Abstracts.SuperSubBaseAbstract.CanReadWrite(p) AndAlso garleDor.Abstracts.SuperSubBaseAbstract.IsBindable(p)).ToList
            liProps.ForEach(Sub(p) t.Columns.Add(p.Name))
            Dim liPropsName As List(Of String) = liProps.Select(Function(p) p.Name).ToList
            Dim r As DataRow
            For Each c In myList
                r = t.NewRow
                liProps.ForEach(Sub(p) r(p.Name) = garleDor.Abstracts.SuperSubBaseAbstract.GetValueByName(c, p.Name))
                t.Rows.Add(r)
            Next
            For Each cols As DataColumn In t.Columns
                cols.ColumnName = garleDor.Abstracts.SuperSubBaseAbstract.GetPropertyDisplayName(myList.First, cols.ColumnName)
            Next
            Dim result As ExportArgument = ExportData(t, s.FileName, [Enum].GetValues(GetType(ExportFormats))(s.FilterIndex - 1))
            s.Dispose()
            If result.CancelOrFailed Then
                MsgBox("File not saved.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "")
            Else
                MsgBox("File saved.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "")
            End If
            Return result


        Else
            s.Dispose() : s = Nothing
            Return New ExportArgument()
        End If

    End Function



    ''' <summary>
    ''' Export a Datatable into certain Format and/or Encoding.
    ''' </summary>
    ''' <param name="t">The DataTable which should be exported into the given FileFormat.</param>
    ''' <param name="FileNamePath">The FullPath of the File which should be created.</param>
    ''' <param name="f">The ExportFormat which should be used for the exported file.</param>
    ''' <returns>An ExportArgument with results if, why and where the export was not completed or cancelled.</returns>
    Public Shared Function ExportData(t As DataTable, FileNamePath As String, f As ExportFormats) As ExportArgument
        ' Comparing with Nothing is also true for an empty path. A null table, an empty table or
        ' no path returns a default argument and writes no file.
        If t Is Nothing OrElse FileNamePath = Nothing OrElse t.Rows.Count = 0 Then Return New ExportArgument()
        ' Every export path takes a DataSet. A table already in a DataSet brings all of its
        ' sibling tables along: XML and Excel write every table in the set. CSV writes a set's
        ' first table only, so there the table goes alone in a set of its own.
        If t.DataSet Is Nothing Then
            Dim d As New DataSet()
            d.Tables.Add(t)
            Return ExportData(t.DataSet, FileNamePath, f)
        ElseIf f = ExportFormats.CSV_Comma_Delimited OrElse f = ExportFormats.CSV_TAB_Delimited Then
            Dim d As New DataSet()
            d.Tables.Add(t.Copy)
            Return ExportData(d, FileNamePath, f)
        Else
            Return ExportData(t.DataSet, FileNamePath, f)
        End If
    End Function

    ''' <summary>
    ''' Export the first DataTable of a DataSet into certain Format and/or Encoding.
    ''' </summary>
    ''' <param name="d">The DataSet which should be exported into the given FileFormat.</param>
    ''' <param name="Path">The FullPath of the File which should be created.</param>
    ''' <param name="f">The ExportFormat which should be used for the exported file.</param>
    ''' <returns>An ExportArgument with results if, why and where the export was not completed or cancelled.</returns>
    Public Shared Function ExportData(d As DataSet, Path As String, f As ExportFormats) As ExportArgument
        If d Is Nothing OrElse Path = Nothing Then Return New ExportArgument()
        Select Case f
            Case ExportFormats.Excel : Return ExportToExcel(d, Path)
            Case ExportFormats.XML : Return ExportToXML(d, Path)
            Case ExportFormats.CSV_Comma_Delimited : Return ExportToCSVComma(d, Path)
            Case ExportFormats.CSV_TAB_Delimited : Return ExportToCSVTab(d, Path)
        End Select
        ' Any ExportFormats value not handled above writes nothing.
        Return New ExportArgument()
    End Function


    Private Shared Function ExportToXML(d As DataSet, Path As String) As ExportArgument
        Dim r As New ExportArgument()
        r.Dataset = d : r.TargetFilePath = Path : r.CommandKey = ExportFormats.XML
        r.CancelOrFailed = False
        If d Is Nothing Then Return New ExportArgument()
        ' A delete that fails is reported as the file being in use, and the export ends before
        ' anything is written.
        If System.IO.File.Exists(r.TargetFilePath) Then
            Try
                System.IO.File.Delete(r.TargetFilePath)
            Catch ex As Exception
                r.CancelOrFailed = True
                MsgBox("File is currently in use.", MsgBoxStyle.Critical)
                Return r
            End Try
        End If
        Try
            ' GetXml writes the data of every table in the set without a schema.
            IO.File.WriteAllText(r.TargetFilePath, d.GetXml)
        Catch
            MsgBox("File can't be created.", MsgBoxStyle.Critical)
            r.CancelOrFailed = True
            Return r
        End Try
        Return r
    End Function


    Private Shared Function ExportToCSVComma(d As DataSet, Path As String) As ExportArgument
        Return ExportToCSV(d, Path, ExportFormats.CSV_Comma_Delimited)
    End Function
    Private Shared Function ExportToCSVTab(d As DataSet, Path As String) As ExportArgument
        Return ExportToCSV(d, Path, ExportFormats.CSV_TAB_Delimited)
    End Function


    Private Shared Function ExportToCSV(d As DataSet, Path As String, DelimitedFormat As ExportFormats) As ExportArgument
        Dim r As New ExportArgument()
        r.Dataset = d : r.TargetFilePath = Path : r.CommandKey = DelimitedFormat
        r.CancelOrFailed = False

        Dim del As String = vbTab
        Select Case r.CommandKey
            Case ExportFormats.CSV_Comma_Delimited : del = ","
            Case ExportFormats.CSV_TAB_Delimited : del = vbTab
        End Select

        Try

            Dim RowText As String = String.Empty
            ' Only the first table is written.
            Dim t1 As DataTable = d.Tables(0)

            Dim flb As New Text.StringBuilder()
            ' get collumnnames
            Dim ls As New List(Of String)
            For Each c In t1.Columns
                ls.Add(c.ColumnName)
            Next
            flb.AppendLine(String.Join(del, ls.Select(Function(v) CsvField(v, del))))

            For Each r1 As DataRow In t1.Rows
                ' Each value is written as its text, so DBNull becomes an empty field.
                flb.AppendLine(String.Join(del, r1.ItemArray.Select(Function(v) CsvField(v, del))))
            Next
            IO.File.WriteAllText(Path, flb.ToString)
        Catch ex As Exception
            ' This path shows no message of its own. The caller's "File not saved." is the only
            ' notice.
            r.CancelOrFailed = True
        End Try

        Return r
    End Function

    ''' <summary>
    ''' A value holding the delimiter, a quote or a line break is quoted, its quotes doubled; any
    ''' other value is written as it is.
    ''' </summary>
    Private Shared Function CsvField(v As Object, del As String) As String
        Dim s As String = Convert.ToString(v)
        If s.IndexOfAny((del & """" & vbCrLf).ToCharArray) < 0 Then Return s
        Return """" & s.Replace("""", """""") & """"
    End Function

    Private Shared Function ExportToHTML(d As DataSet, Path As String) As ExportArgument
        Return New ExportArgument
    End Function

    Private Shared Function ExportToExcel(d As DataSet, Path As String) As ExportArgument
        Dim r As New ExportArgument() With {.Dataset = d, .TargetFilePath = Path, .CommandKey = ExportFormats.Excel, .CancelOrFailed = False}
        ' The omitted argument uses xlWorkbookNormal, which matches the "xls" extension that
        ' GetExtension gives for Excel.
        ExportToExcel(r,)
        Return r
    End Function


    '
    ' hack
    '
    Private Shared Function ConvIfNull(i As Object) As Object
        Try
            If i IsNot Nothing AndAlso Not TypeOf i Is System.DBNull Then
                If TypeOf i Is String Then
                    If i = "" Then
                        Return " "
                    Else
                        Return i
                    End If
                Else
                    Return i
                End If
            End If
        Catch
        End Try
        Return i
    End Function


    Friend Shared Sub ExportToExcel(e As ExportArgument, Optional FileFormat As EnumExcelFormatProxy = EnumExcelFormatProxy.xlWorkbookNormal)
        '
        ' First, check to see that Excel is available...
        ' If it is not, we'll show a message and leave the app.
        '
        Dim xlApplication As Object
        Try
            ' Excel is reached only through late binding, so every Excel call in this method is
            ' resolved at run time.
            xlApplication = CreateObject("Excel.Application")
            '
            ' Excel is available. Get rid of it until it's needed.
            '
        Catch ex As Exception
            e.CancelOrFailed = True
            MsgBox("This task requires at least Microsoft Office Excel 2000. Please install it and try again.", MsgBoxStyle.Critical)
            Return
        End Try

        If System.IO.File.Exists(e.TargetFilePath) Then
            Try
                System.IO.File.Delete(e.TargetFilePath)
            Catch ex As Exception
                e.CancelOrFailed = True
                ' Releases the Excel reference before leaving, because nothing below runs on this
                ' path.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApplication)
                MsgBox("File is currently in use.", MsgBoxStyle.Critical)
                Return
            End Try
        End If

        '
        ' Excel is available and File could be deleted. Create it.
        '
        Dim xlWorkbook As Object
        Dim tableNumber, rowNumber, columnNumber As Integer
        Dim xlWorksheet As Object
        Try
            tableNumber = 0
            xlWorkbook = xlApplication.Workbooks.Add
            ' Sheets.Add inserts each new sheet before the active one, so the workbook's default
            ' sheet stays in place.
            xlWorksheet = xlWorkbook.ActiveSheet

            '
            ' Each DataTable will have its own Worksheet.
            '
            For Each dt As DataTable In e.Dataset.Tables
                tableNumber += 1

                ' Get the Column Names from the DataTable
                Dim o(dt.Rows.Count, dt.Columns.Count - 1) As Object
                For columnNumber = 0 To dt.Columns.Count - 1
                    o(0, columnNumber) = dt.Columns(columnNumber).ColumnName
                Next columnNumber

                ' Populate the Data...
                For columnNumber = 0 To dt.Columns.Count - 1
                    For rowNumber = 0 To dt.Rows.Count - 1
                        ' Data row n goes to array row n + 1, because row 0 holds the headers.
                        o(rowNumber + 1, columnNumber) = dt.Rows(rowNumber).ItemArray(columnNumber)
                    Next rowNumber
                Next columnNumber

                Dim n As String = String.Empty
                Dim t As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                Dim l As Integer = t.Length
                If dt.Columns.Count > l Then
                    ' Builds the column letters for the last column: for 28 columns, (27 \ 26) - 1
                    ' = 0 gives "A" and 27 Mod 26 = 1 gives "B", so "AB". At most two letters are
                    ' produced, which covers columns A through ZZ (702 columns).
                    n = t.Substring(((dt.Columns.Count - 1) \ l) - 1, 1)
                End If
                n &= t.Substring(((dt.Columns.Count - 1) Mod l), 1)

                '
                ' Populate the DataTable into the worksheet...
                '
                xlWorksheet = xlWorkbook.Sheets.Add
                ' Excel rejects sheet names that are too long, that contain disallowed characters
                ' or that repeat an existing name. Such a name throws and ends in the outer Catch.
                xlWorksheet.Name = dt.TableName
                ' Must match the array's shape exactly. For example, 3 rows and 28 columns give
                ' "A1:AB4", where the extra row holds the headers.
                Dim xlRange As String = String.Format("A1:{0}{1}", n, dt.Rows.Count + 1)
                ' Writes the whole block in one COM call instead of one call per cell.
                xlWorksheet.Range(xlRange, Type.Missing).Value2 = o
                xlWorksheet = Nothing ' <= Very important, to make sure our mWorksheet is not locked
            Next dt

            '
            ' Great! All the information is in the worksheet.
            ' Save the File.
            '
            Try
                xlWorkbook.SaveAs(e.TargetFilePath, FileFormat)
            Catch
                e.CancelOrFailed = True
                MsgBox("There were errors while saving your file. Check your disk space and permissions then try again.", MsgBoxStyle.Exclamation)
            End Try

            '
            ' Clean up...
            '
            Try
                ' Passing False closes without saving again, so Excel shows no prompt.
                If xlWorkbook IsNot Nothing Then xlWorkbook.Close(False)
            Catch
            End Try

            Try
                xlApplication.Quit()
            Catch
            End Try

            '
            ' Release COM references in a loop to make sure all of the
            ' Excel instances exit. If the Excel instances don't exit,
            ' the server will remain in memory in an endless loop with
            ' strange results.
            '
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWorksheet)
            Catch
            End Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlWorkbook)
            Catch
            End Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApplication)
            Catch
            End Try
            xlWorkbook = Nothing
            xlApplication = Nothing

            ' Waits for finalizers already queued, including those of released COM wrappers.
            GC.WaitForPendingFinalizers()
        Catch
            e.CancelOrFailed = True
            MsgBox("There were errors while saving your file. Check your disk space and permissions then try again.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Function ConvertTableToXMLNode(t As DataTable, x As XmlElement) As XmlElement
        For Each r As System.Data.DataRow In t.Rows
            For Each c As DataColumn In t.Columns
                ' CreateElement is outside the Try, so a column name that is not a valid XML name
                ' throws to the caller.
                Dim cell As XmlElement = x.OwnerDocument.CreateElement(c.ColumnName)
                Try
                    ' CStr throws on DBNull, so a null cell becomes an empty element.
                    cell.InnerText = CStr(r.Item(c.ColumnName))
                Catch ex As Exception
                    cell.InnerText = ""
                End Try
                x.AppendChild(cell)
            Next
        Next
        Return x
    End Function


#Region "FileFormat Extension GetExtension(the filetype enumerations)"
    Public Shared Function GetExtension(s As Export.ExportFormats) As String
        Select Case s
            Case ExportFormats.Excel : Return "xls"
            Case ExportFormats.XML : Return "xml"
            Case ExportFormats.CSV_Comma_Delimited, ExportFormats.CSV_TAB_Delimited : Return "csv"
            ' Returns the member name for a defined member, or the number as text for a value that
            ' is not defined.
            Case Else : Return s.ToString() ' correct for everything else
        End Select
    End Function
#End Region

#Region "Enumerations"

    Enum EnumExcelFormatProxy As Integer
        xlAddIn = 18
        xlCSV = 6
        xlCSVMac = 22
        xlCSVMSDOS = 24
        xlCSVWindows = 23
        xlCurrentPlatformText = -4158
        xlDBF2 = 7
        xlDBF3 = 8
        xlDBF4 = 11
        xlDIF = 9
        xlExcel2 = 16
        xlExcel2FarEast = 27
        xlExcel3 = 29
        xlExcel4 = 33
        xlExcel4Workbook = 35
        xlExcel5 = 39
        ''' <summary>
        ''' xlExcel5 and xlExcel7 share the value 39, so either name passes the same number to
        ''' Excel.
        ''' </summary>
        xlExcel7 = 39
        xlExcel9795 = 43
        xlHtml = 44
        xlIntlAddIn = 26
        xlIntlMacro = 25
        xlSYLK = 2
        xlTemplate = 17
        xlTextMac = 19
        xlTextMSDOS = 21
        xlTextPrinter = 36
        xlTextWindows = 20
        xlUnicodeText = 42
        xlWebArchive = 45
        xlWJ2WD1 = 14
        xlWJ3 = 40
        xlWJ3FJ3 = 41
        xlWK1 = 5
        xlWK1ALL = 31
        xlWK1FMT = 30
        xlWK3 = 15
        xlWK4 = 38
        xlWKS = 4
        xlWorkbookNormal = -4143
        xlWorks2FarEast = 28
        xlWQ1 = 34
        xlXMLSpreadsheet = 46
    End Enum


    ''' <summary>
    ''' Members are listed in the save dialog in value order. Adding a member changes which filter
    ''' index selects each format.
    ''' </summary>
    Enum ExportFormats
        Excel = 0
        XML = 3
        CSV_Comma_Delimited = 4
        CSV_TAB_Delimited = 5
    End Enum
#End Region
End Class
End Namespace
