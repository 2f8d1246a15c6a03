' Output item naming one specialized order command, together with the symbol it targets and a
' minimum number of orders.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable(), _
ClassInterface(ClassInterfaceType.AutoDual), _
ComVisible(True)> _
Public NotInheritable Class StrategyUtilityOrderCommands
	Inherits StrategyUtilityOrderCommandsBase

	Public Overrides ReadOnly Property Type As StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
		Get
			Return EnumStrategyUtilityOutputItemType.Order_Command
		End Get
	End Property
	''' <summary>
	''' Numbers do not follow declaration order: Close_All_Positions_Per_Account is 13, and 7 to 9
	''' are unused. So the number, not the position, identifies each command, and changing a number
	''' changes which command that value means.
	''' </summary>
	Public Enum enumSpecializedOrderAction

		na = 0

		Close_Associated_Positions = 1

		Close_Positions_By_Symbol = 2

		Close_All_Positions_Per_Account = 13

		Close_Losing_Positions = 3

		Close_Winning_Positions = 4

		Clean_Root_Order_History = 5

		Clean_Root_Order_And_Executed_Price_History = 6

		Clear_Orders_List_Per_Associated_Account = 10

		Clear_Orders_List_in_All_Accounts = 11

		Cancel_Orders_In_Orders_list_By_Symbol = 12

		Cancel_All_Order_By_Account = 14

		Fail = 80

		Pass = 81

		Take_No_Action_And_Drop_Order = 99

	End Enum

	Public Property Order_Command As enumSpecializedOrderAction

	Public Property Minimum_Orders_Must_Exist As Integer

	Public Property Symbol As String
End Class

End Namespace
