' Builds orders in the PREPARED status, either empty, copied from another order, or tied to an
' account's ID, and exposes the order's Message as a bindable Title.
Imports GarleDor.Abstracts
Imports GSNetCom
Imports garleDor.InteropPlus
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
<Serializable()>
<Bindable(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public NotInheritable Class PreparedOrder
    Inherits Order

    Public Sub New()
        MyBase.orderStatus = EnumOrderStatus.PREPARED
    End Sub

    Public Sub New(e As Order)
        MyBase.CopyFrom(e)
        ' Set after CopyFrom so that the status copied from the source order is replaced by
        ' PREPARED.
        MyBase.orderStatus = EnumOrderStatus.PREPARED
    End Sub

    Public Sub New(e As Account)
        MyBase.accountID = e.accountID
        MyBase.orderStatus = EnumOrderStatus.PREPARED
    End Sub

    Public Property Title As String
        Get
            Return Me.Message
        End Get
        Set(value As String)
            Message = value
            ' Raises the change notice under "Title", so that bindings to Title refresh when
            ' Message is written through this setter.
            NotifyChange("Title")
        End Set
    End Property

    Public Overrides Function GetDefaultColumns() As List(Of String)
        Return New List(Of String)(
            {"Title",
            "orderAction",
            "EntryQuantity",
            "Symbol",
            "AccountName",
            "AccountID",
            "Broker"})
    End Function
End Class
End Namespace
