''' <summary>
''' Order-command output item whose Type is always Order_Command, holding the action to take, a
''' minimum order count and a symbol as plain settable values with no logic of their own. It
''' overrides neither Save nor Load, so it inherits the base class's persistence. In the enum, na
''' through Clean_Root_Order_History take 0 to 5, with na as the default. Cause_Failure and
''' Take_No_Action_And_Drop_Order carry the explicit values 80 and 99. Minimum_Orders_Must_Exist
''' starts at 0 and Symbol at Nothing.
''' </summary>
<Serializable()> _
Public NotInheritable Class StrategyUtilityOrderCommands : Inherits Addin.StrategyUtilityOrderCommandsBase

    Private _Order_Command As enumSpecializedOrderAction
    Private _Minimum_Orders_Must_Exist As Integer
    Private _Symbol As String

    Public Overrides ReadOnly Property Type As garleDor.Addin.StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
        Get
            Return Addin.StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType.Order_Command
        End Get
    End Property

    Public Enum enumSpecializedOrderAction
        na
        Close_Associated_Positions
        Close_Positions_By_Symbol
        Close_Losing_Positions
        Close_Winning_Positions
        Clean_Root_Order_History
        Cause_Failure = 80
        Take_No_Action_And_Drop_Order = 99
    End Enum

    Public Sub New()
    End Sub

    Public Property Order_Command As enumSpecializedOrderAction
        Get
            Return _Order_Command
        End Get
        Set(ByVal value As enumSpecializedOrderAction)
            _Order_Command = value
        End Set
    End Property

    Public Property Minimum_Orders_Must_Exist As Integer
        Get
            Return _Minimum_Orders_Must_Exist
        End Get
        Set(ByVal value As Integer)
            _Minimum_Orders_Must_Exist = value
        End Set
    End Property

    Public Property Symbol As String
        Get
            Return _Symbol
        End Get
        Set(ByVal value As String)
            _Symbol = value
        End Set
    End Property

End Class
