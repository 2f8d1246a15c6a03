Namespace Addin
    ' The contracts by which the platform calls each kind of add-in; each base class implements one.

    Public Interface ISignalAddin
        ''' <summary>
        ''' Every contract names its method GetData. Each has its own input type, so one class can
        ''' implement several through overloads that differ by parameter type.
        ''' </summary>
        Function GetData(ByVal e As SignalInput) As SignalOutput
    End Interface

    Public Interface IStrategyUtilityAddin
        Function GetData(ByVal e As StrategyUtilityInput) As StrategyUtilityOutput
    End Interface

    Public Interface IBoxAddin
        ''' <summary>
        ''' BoxOutput's HasData comes from OutputTechnicalBase and is False unless overridden.
        ''' </summary>
        Function GetData(ByVal e As BoxInput) As BoxOutput
    End Interface

    Public Interface IChartPatternAddin
        Function GetData(ByVal e As ChartPatternInput) As ChartPatternOutput
    End Interface

    Public Interface ICandleStickPatternAddin
        Function GetData(ByVal e As CandleStickPatternInput) As CandleStickPatternOutput
    End Interface

    Public Interface INotificationAddin
        Function GetData(ByVal e As NotificationInput) As NotificationOutput
    End Interface

    ''' <summary>
    ''' The input and output are DataMinerInput and DataMinerOutput; the output has no HasData.
    ''' </summary>
    Public Interface IDataMinerAddinAddin
        Function GetData(ByVal e As DataMinerInput) As DataMinerOutput
    End Interface

    Public Interface IPropertyExtensionAddin
        Function GetData(ByVal e As PropertyExtensionInput) As PropertyExtensionOutput
    End Interface

    Public Interface IQuoteSignal
        Function GetData(ByVal e As QuoteSignalInput) As QuoteSignalOutput
    End Interface

    ''' <summary>
    ''' This is the only contract with a second member: besides GetData, an implementer must supply
    ''' a SymbolSelectorUserControl.
    ''' </summary>
    Public Interface ISymbolSelectorAddin
        Function GetData(ByVal e As SymbolSelectorInput) As SymbolSelectorOutput
        Function GetSymbolSelectorUserControl() As SymbolSelectorUserControl
    End Interface
End Namespace
