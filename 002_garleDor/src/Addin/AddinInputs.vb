Imports System.Runtime.InteropServices

Namespace Addin
    ' The inputs and outputs that type each kind of add-in's request and result.

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class SignalInput
        Inherits InputIndicatorBase
    End Class

    ''' <summary>
    ''' ProgramInput derives straight from InputBase. SignalInput, ChartPatternInput and
    ''' CandleStickPatternInput derive from InputIndicatorBase instead.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class ProgramInput
        Inherits InputBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class ChartPatternInput
        Inherits InputIndicatorBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class CandleStickPatternInput
        Inherits InputIndicatorBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class DataMinerInput
        Inherits InputBase
    End Class

    ''' <summary>
    ''' DataMinerOutput is a plain OutputBase, not an OutputTechnicalBase, so it has no HasData.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class DataMinerOutput
        Inherits OutputBase
    End Class

    ''' <summary>
    ''' BoxOutput inherits HasData from OutputTechnicalBase, which returns False unless a derived
    ''' class overrides it.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class BoxOutput
        Inherits OutputTechnicalBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class StrategyUtilityInput
        Inherits InputBase
    End Class

    ''' <summary>
    ''' This is the only MustInherit class in this file and the only one built on InputSuperBase, so
    ''' a usable input must be a derived class.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public MustInherit Class ScannerProviderInput
        Inherits InputSuperBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class FinancialModelSolutionInput
        Inherits InputBase
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class FinancialModelSolutionOutput
        Inherits OutputBase
    End Class

    ''' <summary>
    ''' QuoteSignalOutputItem and NotificationOutputItem derive from BaseAbstract rather than
    ''' OutputBase.
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class QuoteSignalOutputItem
        Inherits Abstracts.BaseAbstract
    End Class

    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class NotificationOutputItem
        Inherits Abstracts.BaseAbstract

        ''' <summary>
        ''' Route uses NotificationInput's own EnumNotificationRoute, so the item and its input
        ''' share one set of route values.
        ''' </summary>
        Public Property Route As NotificationInput.EnumNotificationRoute
        Public Property Message As String
        Public Property UniqueKey As String
        ''' <summary>
        ''' A plain string: nothing here checks its form.
        ''' </summary>
        Public Property Email_To_Address As String
    End Class
End Namespace
