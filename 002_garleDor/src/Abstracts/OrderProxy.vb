' Holds a snapshot of an order's identity and entry execution details, plus robot ownership, for
' use through IEntryOrderInfo and COM. The live order is kept in AssociatedOrder but left out of
' XML serialization.
Namespace Abstracts

    <Serializable>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public NotInheritable Class OrderProxy
        Implements garleDor.Interfaces.IEntryOrderInfo

        Public Property OrderID As String
        Public Property RobotGUID As String
        Public Property IsRobot As Boolean
        Public Property ParentGUID As String
        Public Property RootOrderGUID As String

        Public Property OrderGUID As String
        Public Property RelativePriceLegType As OrderBase.EnumRelativePriceLegType
        Public Property ParentIsRoot As Boolean

        <System.Xml.Serialization.XmlIgnore>
        <System.Runtime.InteropServices.ComVisible(False)>
        Public Property AssociatedOrder As Order

        ''' <summary>
        ''' VB string comparison treats Nothing and "" alike, so this is False only when OrderGUID,
        ''' OrderID and ParentGUID are all empty and there is no robot GUID flagged by IsRobot. An
        ''' otherwise empty proxy with IsRobot True and RobotGUID "R1" still returns True.
        ''' </summary>
        Public Function HasOrderInfo() As Boolean
            Return Not ((Me.OrderGUID = Nothing AndAlso Me.OrderID = Nothing) AndAlso ((Me.RobotGUID = Nothing OrElse IsRobot = False) AndAlso Me.ParentGUID = Nothing))
        End Function

        Public Property EntryExecutedOrderAction As OrderBase.EnumOrderAction
        Public Property EntryExecutedPrice As Decimal
        Public Property EntryExecutedTime As Date
        Public Property EntryWasCancelled As Boolean
        Public Property ExecutedOrderWasSoldSHort As Boolean
        Public Property TotalFilledOutstanding As Decimal Implements Interfaces.IEntryOrderInfo.TotalFilledOutstanding

        ''' <summary>
        ''' Returns false if there has not been a valid entry price!
        ''' </summary>
        ''' <returns></returns>
        Public Function HasEntryInfo() As Boolean
            Return EntryExecutedPrice > 0
        End Function

    End Class

End Namespace
