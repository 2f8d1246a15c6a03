' Stores a formula's text together with the addin input references it uses, and round-trips both
' through XML. Save writes the base data, then one InputAndAddinReference node that holds each
' item's own XML; Load clears the list and reads that node back. IsValid checks the formula text
' and whether each reference suits formula use. Two helpers copy references to or from an
' observable collection.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
    <Serializable(), Bindable(True), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class MarketConditionFormula
        Inherits BaseAbstract
        Public Property Formula As String

        Public Property Items() As List(Of Addin.InputAndAddinReference)
            Get
                ' Recreated when Nothing, so assigning Nothing through the setter leaves an empty
                ' list on the next read.
                If _Items Is Nothing Then
                    _Items = New List(Of Addin.InputAndAddinReference)
                End If
                Return _Items
            End Get
            Set(ByVal Value As List(Of Addin.InputAndAddinReference))
                _Items = Value
            End Set
        End Property

        Sub New()

        End Sub

        Sub New(e As XElement)
            Load(e)
        End Sub

        Public Overrides Function Save() As XElement
            Save = MyBase.Save

            Dim ItemsNode = CreateNewByName("InputAndAddinReference")

            For Each Item In Items
                ItemsNode.Add(Item.Save)
            Next
            Save.Add(ItemsNode)
        End Function

        Public Overrides Sub Load(e As XElement)
            MyBase.Load(e)

            ' Cleared first so that reloading replaces the references instead of adding to them; a
            ' missing node leaves the list empty.
            Items.Clear()

            Dim ItemsNode As XElement

            If e.Element("InputAndAddinReference") IsNot Nothing Then
                ItemsNode = e.Element("InputAndAddinReference")
                For Each Current In ItemsNode.Elements
                    Items.Add(New Addin.InputAndAddinReference(Current))
                Next
            End If

        End Sub

        Public Overrides Function IsValid() As Boolean
            ' Cleared first so earlier messages do not carry over; the errors ApplyRules records
            ' count with the checks below.
            Errors.Clear()
            ApplyRules()
            ' Nothing and "" both count as empty here, and references are checked only when a
            ' formula exists, so an empty formula reports just one error.
            If Formula = Nothing Then
                Errors.Add("Formula is empty.")
            Else
                If Items.Count > 0 Then
                    Items.ForEach(Sub(r)
                                      If Not r.IsValidForFormulaUse Then
                                          Errors.Add(r.Errors)
                                      End If
                                  End Sub)
                End If
            End If
            Return Not Errors.HasErrors
        End Function

        Public Sub CloneCollection(e As System.Collections.ObjectModel.ObservableCollection(Of Addin.InputAndAddinReference))
            Items.Clear()
            ' Replaces the current items with each entry's Copy, in the collection's order.
            e.ToList.ForEach(Sub(s) Items.Add(s.Copy))
        End Sub

        Public Sub CopyToCollection(e As System.Collections.ObjectModel.ObservableCollection(Of Addin.InputAndAddinReference))
            ' Appends without clearing the target, so entries already in e stay ahead of the
            ' copies.
            Items.ToList.ForEach(Sub(s) e.Add(s.Copy))
        End Sub

        Private _Items As List(Of Addin.InputAndAddinReference)

    End Class

End Namespace
