' Describes an order adjustment returned by a strategy utility. Each Apply_ flag pairs with a
' value: symbol, account, quantity, action and expiration. GetExpiration turns the expiration
' settings into a time, measured from the time it is given.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Addin
<System.Serializable(), _
ComVisible(True), _
ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class StrategyUtilityOrderAdjustment
	Inherits StrategyUtilityOutputItem


	Public Property Apply_Symbol As Boolean

	Public Property Symbol As String

	Public Property Apply_Account As Boolean

	Public Property AccountID As String

	Public Property Apply_Quantity As Boolean

	Public Property orderedQuantity As Decimal

	Public Property Apply_Order_Action As Boolean

	Public Property orderAction As OrderBase.enumOrderAction

	Public Property Apply_Order_Expiration As Boolean

	Public Property Expiration_Unit As New EnumExpirationType

	''' <summary>
	''' Values skip 1. Intervals uses Expiration_Interval, while the other units use
	''' Expiration_Offset as a count of that unit.
	''' </summary>
	Public Enum EnumExpirationType
		Intervals = 0
		Minutes = 2
		Hours = 3
		Days = 4
	End Enum

	Public Property Expiration_Interval As Data.HistQuoteDataBaseRequest.EnumBarInterval = Data.HistQuoteDataBaseRequest.EnumBarInterval._1_Minute

	Public Property Expiration_Offset As New Decimal(1)

	Public Overrides ReadOnly Property Type As StrategyUtilityOutputItem.EnumStrategyUtilityOutputItemType
		Get
			Return EnumStrategyUtilityOutputItemType.Order_Adjustment
		End Get
	End Property


	Public Function GetExpiration(CurrentTime As DateTime) As DateTime

		' Now is returned only if Expiration_Unit matches none of the cases below.
		Dim CurrentOrderDateTime = Now

		Select Case Expiration_Unit
			Case EnumExpirationType.Intervals

				Dim SnapPoint = Data.HistoricalDataPointChain.GetSnapPoint(CurrentTime, Expiration_Interval)

				' Starts from the snap point for CurrentTime at this interval, then adds the
				' interval's numeric value times the offset, as minutes.
				CurrentOrderDateTime = SnapPoint.AddMinutes(Expiration_Interval * Expiration_Offset)
			Case EnumExpirationType.Days
				CurrentOrderDateTime = CurrentTime.AddDays(Expiration_Offset)

			Case EnumExpirationType.Hours
				' For example, an offset of 1.5 from 10:00 gives 11:30.
				CurrentOrderDateTime = CurrentTime.AddHours(Expiration_Offset)

			Case EnumExpirationType.Minutes
				CurrentOrderDateTime = CurrentTime.AddMinutes(Expiration_Offset)
		End Select
		Return CurrentOrderDateTime
	End Function

End Class

End Namespace
