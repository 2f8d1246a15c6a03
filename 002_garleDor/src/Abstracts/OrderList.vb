Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' An order as it stands in an account's order list: what was placed, and what became of it.
''' </summary>
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class OrderList
    Inherits OrderBase

    Public Enum EnumConditionType
        None = 0
        Greater_Than = 1
        Less_Than = 2
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    <Display(Name:="Filled Quantity", Description:="The number of shares actually filled in the order.")>
    Public Property filledQuantity As Decimal
    <Display(Name:="Executed Price", Description:="The price the order was filled at.")>
    Public Property executedPrice As Decimal
    <Display(Name:="Condition Type")>
    Public Property conditionType As EnumConditionType
    <Display(Name:="Order Placed Time")>
    Public Property orderPlacedTime As Date
    <Display(Name:="Order Executed Time")>
    Public Property orderExecutedTime As Date

    ''' <summary>
    ''' Only an open order can still be cancelled.
    ''' </summary>
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public ReadOnly Property CanCancel As Boolean
        Get
            Return orderStatus = EnumOrderStatus.OPEN
        End Get
    End Property

    Public Function IsCancelled() As Boolean
        Return orderStatus = EnumOrderStatus.CANCELLED
    End Function

End Class
End Namespace
