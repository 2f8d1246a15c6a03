' Defines an order base class on top of AccountBase that holds an order's identity, grouping,
' origin, routing and alert settings. The orderNum property is an alias for orderId and raises
' change notifications under both names. Generate20CharID builds IDs from an unpadded timestamp
' followed by GUID hex digits. ResetAllIDs uses it to reissue the client and batch IDs, calls
' RenewGUID, and draws a random group order ID.
Imports garleDor.Abstracts.OrderBase
Imports garleDor.Abstracts.StockBase
Imports System.Xml.Serialization
Imports garleDor.Utils.Serialization
Imports garleDor.Tools
Imports garleDor.Abstracts
Imports garleDor.Abstracts.AlertItem
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations


Namespace Abstracts
<Bindable(True)> _
<Serializable()> _
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class OrderBaseSupersub
    Inherits AccountBase

#Region "Stops Management"
#End Region

#Region "ORDER PACKAGES GROUPS and other group orders ( Contingent and Brackets)"

#Region "GROUP ORDERS"
    ''' <summary>
    ''' Values are partly explicit and not in declaration order: na=0, CONTINGENT=1 to
    ''' ONE_TRIGGERS_OCO=4, then 7, 5 and 6, so inserting or reordering members changes the stored
    ''' numbers.
    ''' </summary>
    Public Enum EnumGroupOrderType
        na = 0 '#Not sent with a specific algorithm
        CONTINGENT
        ONE_CANCELS_ALL
        ONE_TRIGGERS_ALL
        ONE_TRIGGERS_OCO '#One Triggers Other
        ONE_CANCELS_OTHERS = 7
        BRACKETED = 5
        ONE_CANCELS_ALL_EXCEPT_FOLDER = 6



        '// Codes used for admin displays
        ORDER_FOLDER = 100 '#Enclosed Order
        ''' <summary>
        ''' Implicitly numbered 101, one past ORDER_FOLDER.
        ''' </summary>
        ADVANCED_OPTIONS_ORDER '#Advanced options order (Stops,OCO,Etc...)
    End Enum
#End Region

#Region "Trailing"
    ''' <summary>
    ''' Selects whether a stop's trailing amount is read as a money offset or a percentage.
    ''' </summary>
    Public Enum EnumTrailByType 'Handles the trailing by options when assigning a stop order
        Money
        Percentage
    End Enum
#End Region

#End Region

#Region "ALERT OPTIONS"

    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property AlertTarget As AlertItem.EnumAlertTarget
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property AlertSound As AlertItem.EnumSounds
#End Region

#Region "FLAGS"
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property IsCustomProgramTrade As Boolean
#End Region


#Region "ORDER IDS & GROUPINGS "
    <Display(AutoGenerateField:=False), Bindable(False)> _
    Public Property RobotGUID As String

    <Display(Name:="Order Id", Description:="Number associated with the order.")> _
    Public Property orderId As String 'Overload of order number
    Public Property orderNum As String
        Get
            Return orderId
        End Get
        Set(value As String)
            ' Raises notifications only on a real change, and under both names, because orderNum
            ' and orderId expose the same stored value.
            If (orderId <> value) Then
                orderId = value
                NotifyChange("orderNum")
                NotifyChange("orderId")
            End If
        End Set
    End Property


    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property RootOrderGUID As String
    <Bindable(False), Display(AutoGenerateField:=False)>
    Public Property ParentGUID As String

    ''' <summary>
    ''' The date parts are not zero-padded, so the prefix is 10 to 17 characters long. The GUID adds
    ''' 32 hex digits after the dashes are removed, so there are always at least 42 characters and
    ''' Substring(0, 20) cannot fail. The ID is the whole prefix plus 3 to 10 hex digits.
    ''' </summary>
    Public Function Generate20CharID() As String
        Dim stamp = Now
        Dim datePrefix As String = $"{stamp.Day}{stamp.Month}{stamp.Year}{stamp.Hour}{stamp.Minute}{stamp.Second}{stamp.Millisecond}"
        Return (datePrefix + Guid.NewGuid.ToString.Replace("-", "")).Substring(0, 20)
    End Function

    <Display(Name:="Order Origin", Description:="Specifies the order's starting origin.")>
    Public Property OrderOrigin As EnumOrderOrigin
    ''' <summary>
    ''' Numbers are explicit and not sequential (None=99, Backtesting=5, Order_Package_Form=6), so
    ''' stored values depend on these exact assignments.
    ''' </summary>
    Public Enum EnumOrderOrigin
        None = 99
        Brokers_Application = 0
        User = 1
        User_Queued = 2
        Robot = 3
        Custom_Trading_Program = 4
        Order_Package_Form = 6
        Backtesting = 5
    End Enum

    ''' <summary>
    ''' In VB, comparing a string with Nothing treats Nothing as "", so both Nothing and an empty
    ''' RobotGUID count as a non-robot order.
    ''' </summary>
    Public Function IsRobotOrder() As Boolean
        Return RobotGUID <> Nothing
    End Function

    <Display(Name:="Routing Destination", Description:="")>
    Public Property routingDestination As EnumRoutingDestination = EnumRoutingDestination.AUTO

    <Display(Name:="Group Order Id", Description:="Number associated with a group order.")>
    Public Property groupOrderId As Long
    <Display(Name:="Group Order Type", Description:="The type of group order specified in the response.")>
    Public Property groupOrderType As EnumGroupOrderType


    <Display(AutoGenerateField:=False), Bindable(False)> _
    Public Property LastAssociatedOrderStatus As EnumOrderStatus

    <Display(AutoGenerateField:=False), Bindable(False)> _
    Public Property IgnoreAssociatedOrderNumber As Boolean

    <Display(Name:="Batch", Description:="ID assigned to grouped account orders.")>
    Public Property BatchID As String ' Overload of group name defined on each Account DataStructure {USER SELECTED}

    <Display(AutoGenerateField:=False), Bindable(False)> _
    Public Property clientOrderId As String 'Overload of ClientOrdnum {Used for keying the RespnseMGR}

#End Region


#Region "FUNCTIONS"
    Public Overridable Sub ReIssueClientID()
        ' Assigns the auto-property's backing field directly, so no setter code runs.
        _clientOrderId = Generate20CharID()
    End Sub

    Public Overridable Sub ResetAllIDs()
        RenewGUID()
        ReIssueClientID()
        BatchID = Generate20CharID()
        ' Rnd returns a value in [0, 1), so the result ranges from 1 (Rnd=0) up to 1,000,000,000.
        groupOrderId = CLng(Int((1000000000 * Rnd()) + 1))
    End Sub

#End Region

End Class
End Namespace
