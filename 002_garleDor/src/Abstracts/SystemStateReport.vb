' Builds a tree of titled report items that serializes to XML. SystemStateReportItem holds a
' title, a value, child items and an optional raw XElement. Save starts from the base class's XML,
' appends each child's own Save output recursively, and then appends the raw element.
' SystemStateReport is the root node and stamps its creation time from the local clock when it is
' constructed.
Imports System.Xml.Linq

Namespace Abstracts
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class SystemStateReport
        Inherits SystemStateReportItem
        Property Created As Date
            Set(value As Date)
                _Created = value
            End Set
            Get
                Return _Created
            End Get
        End Property
        Private _Created As Date

        Sub New(vTitle As String)
            MyBase.New(vTitle)
            Created = Now
        End Sub
    End Class


    <Serializable(), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), Runtime.InteropServices.ComVisible(True)> _
    Public Class SystemStateReportItem
        Inherits SuperBaseAbstract
        Property Items As New List(Of SystemStateReportItem)
        Property Value As String
        Property Title As String
        Property SubItem As XElement

        Sub New()

        End Sub
        Sub New(vTitle As String, e As XElement)
            Title = vTitle
            SubItem = e
        End Sub
        ''' <summary>
        ''' With only a title given, the value repeats the title.
        ''' </summary>
        Sub New(vTitle As String)
            Title = vTitle
            Value = vTitle
        End Sub
        Sub New(vTitle As String, vValue As String)
            Title = vTitle
            Value = vValue
        End Sub

        Sub Add(e As SystemStateReportItem)
            Items.Add(e)
        End Sub
        Public Overrides Function Save() As XElement
            Dim xml = MyBase.Save
            ' Children are appended in the order they were added, ahead of SubItem.
            Items.ForEach(Sub(p) xml.Add(p.Save))
            If SubItem IsNot Nothing Then
                xml.Add(SubItem)
            End If
            Return xml
        End Function

        Shared Function FormatDate(d As Date) As String
            ' Joins the short date and the long time with two spaces, using the current culture's
            ' formats.
            Return d.ToShortDateString & "  " & d.ToLongTimeString
        End Function


    End Class

End Namespace
