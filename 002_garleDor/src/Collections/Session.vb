' An object-valued session that round-trips its entries through XML. Save adds an "Items" element
' with one "Item" child per entry, each carrying Name and Value attributes. Load reads that same
' shape back into a cleared session, so restored values are Strings rather than their original
' types.
Imports System
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Collections

    <Serializable>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class Session
        Inherits SessionGeneric(Of Object)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Loads saved XMLNode
        ''' </summary>
        Public Overrides Sub Load(e As XElement)
            MyBase.Load(e)
            ' Clearing after the base load makes the loaded entries replace the current ones
            ' instead of merging with them.
            Me.Clear()
            ' Any exception, such as an Item with no Name or Value attribute, is swallowed, and
            ' entries read before it stay loaded; a repeated Name keeps its last value.
            Try
                If e.Elements("Items") IsNot Nothing Then
                    For Each item As XElement In e.Elements("Items").Elements
                        Me.Item(item.Attribute("Name").Value) = item.Attribute("Value").Value
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Save as XMLNode
        ''' </summary>
        Public Overrides Function Save() As XElement
            Dim xn = MyBase.Save
            Dim itemsElement As XElement = garleDor.Abstracts.SuperSubBaseAbstract.CreateNewByName("Items")

            Dim x As System.Xml.Linq.XElement
            For Each kvp In Me.InnerList
                x = garleDor.Abstracts.SuperSubBaseAbstract.CreateNewByName("Item")
                garleDor.Abstracts.SuperSubBaseAbstract.SaveAttributeShared(x, "Name", kvp.Key)
                ' Each value is written through CStr, which is why Load gets back text only.
                garleDor.Abstracts.SuperSubBaseAbstract.SaveAttributeShared(x, "Value", CStr(kvp.Value))
                itemsElement.Add(x)
            Next
            ' An empty session writes no Items element, and loading that output leaves the session
            ' empty.
            If itemsElement.Elements.Any Then xn.Add(itemsElement)

            Return xn
        End Function
    End Class

End Namespace
