' Stand-in for Microsoft Excel, a host program that is not to be had here (and there is no COM):
' the class that CreateObject("Excel.Application") makes, compiled into the library, with only the
' members that Tools.Export.ExportToExcel calls. A workbook is saved as plain text, whatever file
' format is asked for: for each sheet a line "[name]", then its rows from row 1 and column A, cells
' separated by tabs, values as invariant text (README).
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Global.Excel

    ''' <summary>The application: the open workbooks.</summary>
    <ProgId("Excel.Application")>
    Public Class Application

        Public ReadOnly Property Workbooks As New Workbooks()

        ''' <summary>Closes every open workbook without saving it.</summary>
        Public Sub Quit()
            Workbooks.Open.Clear()
        End Sub

    End Class

    Public Class Workbooks

        Friend ReadOnly Open As New List(Of Workbook)

        ''' <summary>A new open workbook with one empty, active sheet "Sheet1".</summary>
        Public Function Add() As Workbook
            Dim b As New Workbook(Me)
            Open.Add(b)
            Return b
        End Function

    End Class

    Public Class Workbook

        Private ReadOnly _Owner As Workbooks

        Friend Sub New(owner As Workbooks)
            _Owner = owner
            Sheets.Add()
        End Sub

        Public ReadOnly Property Sheets As New Sheets()

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Sheets.Active
            End Get
        End Property

        ''' <summary>Writes every sheet, in workbook order, to the file. FileFormat is not used.</summary>
        Public Sub SaveAs(Filename As String, Optional FileFormat As Object = Nothing)
            Dim sb As New StringBuilder()
            For Each s In Sheets.List
                s.WriteTo(sb)
            Next
            File.WriteAllText(Filename, sb.ToString())
        End Sub

        ''' <summary>Closes the workbook without saving it.</summary>
        Public Sub Close(Optional SaveChanges As Boolean = False)
            _Owner.Open.Remove(Me)
        End Sub

    End Class

    Public Class Sheets

        Friend ReadOnly List As New List(Of Worksheet)
        Friend Active As Worksheet
        Private _Made As Integer

        ''' <summary>
        ''' A new sheet "SheetN" (N counting the sheets made, skipping names in use), put before the
        ''' active sheet and made the active one.
        ''' </summary>
        Public Function Add() As Worksheet
            Do
                _Made += 1
            Loop While Named("Sheet" & _Made) IsNot Nothing
            Dim w As New Worksheet(Me, "Sheet" & _Made)
            List.Insert(If(Active Is Nothing, 0, List.IndexOf(Active)), w)
            Active = w
            Return w
        End Function

        Friend Function Named(n As String) As Worksheet
            Return List.FirstOrDefault(Function(s) String.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

    Public Class Worksheet

        Private ReadOnly _Sheets As Sheets
        Private _Name As String
        Friend ReadOnly Cells As New Dictionary(Of (Row As Integer, Col As Integer), Object)

        Friend Sub New(sheets As Sheets, name As String)
            _Sheets = sheets
            _Name = name
        End Sub

        ''' <summary>Refuses an empty name, one over 31 characters, one with \ / ? * [ ] : or one that another sheet has.</summary>
        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                Dim other As Worksheet = _Sheets.Named(value)
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny("\/?*[]:".ToCharArray) >= 0 OrElse
                   (other IsNot Nothing AndAlso other IsNot Me) Then
                    Throw New ArgumentException($"Sheet name not allowed: '{value}'.")
                End If
                _Name = value
            End Set
        End Property

        ''' <summary>The cells of an address like "A1:AB4".</summary>
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Return New Range(Me, CStr(Cell1))
        End Function

        Friend Sub WriteTo(sb As StringBuilder)
            sb.Append("[").Append(_Name).AppendLine("]")
            If Cells.Count = 0 Then Return
            Dim rows As Integer = Cells.Keys.Max(Function(k) k.Row), cols As Integer = Cells.Keys.Max(Function(k) k.Col)
            For r As Integer = 1 To rows
                Dim line As New List(Of String)
                For c As Integer = 1 To cols
                    Dim v As Object = Nothing
                    Cells.TryGetValue((r, c), v)
                    line.Add(Convert.ToString(v, CultureInfo.InvariantCulture))
                Next
                sb.AppendLine(String.Join(vbTab, line))
            Next
        End Sub

    End Class

    Public Class Range

        Private ReadOnly _Sheet As Worksheet
        Private ReadOnly _Top, _Left, _Bottom, _Right As Integer

        Friend Sub New(sheet As Worksheet, address As String)
            _Sheet = sheet
            Dim p As String() = address.Split(":"c)
            Dim a = Cell(p(0)), b = Cell(p(1))
            _Top = a.Row : _Bottom = b.Row
            _Left = a.Col : _Right = b.Col
        End Sub

        ''' <summary>"AB4" as row 4, column 28.</summary>
        Private Shared Function Cell(a As String) As (Row As Integer, Col As Integer)
            Dim i, c As Integer
            Do While Char.IsLetter(a(i))
                c = c * 26 + AscW(a(i)) - AscW("A"c) + 1
                i += 1
            Loop
            Return (Integer.Parse(a.Substring(i)), c)
        End Function

        ''' <summary>A two-dimensional array of the range's shape fills the range from its top left cell.</summary>
        Public WriteOnly Property Value2 As Object
            Set(value As Object)
                Dim a As Array = CType(value, Array)
                For r As Integer = _Top To _Bottom
                    For c As Integer = _Left To _Right
                        _Sheet.Cells((r, c)) = a.GetValue(a.GetLowerBound(0) + r - _Top, a.GetLowerBound(1) + c - _Left)
                    Next
                Next
            End Set
        End Property

    End Class

End Namespace
