Imports System.Reflection
Imports System.Threading
Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Data
Imports garleDor.Provider
Imports Cancel = garleDor.Addin.StrategyUtilityOrderCancelCommands
Imports Command = garleDor.Addin.StrategyUtilityOrderCommands

''' <summary>
''' Each test builds its add-ins and inputs in memory from the private classes and helpers below and
''' checks one behaviour of the add-in library. Bars() returns a new chain on every call, so no test
''' sees another's changes.
''' </summary>
Public Class AddinTests

    ''' <summary>
    ''' Every bar time and expected date is an offset from this fixed start, so only the minutes
    ''' between them matter.
    ''' </summary>
    Private Shared ReadOnly T0 As New Date(2024, 1, 2, 9, 30, 0)

    ' Four 1-minute bars: opens 10 to 13, closes 10, 12, 12, 14, highs 12 to 15.
    Private Shared Function Bars() As HistoricalDataPointChain
        Dim h As New HistoricalDataPointChain
        For i = 0 To 3
            ' The arguments go open, high, low, close, volume, date. The i Mod 2 term adds one to
            ' the close of the odd bars, which is why bars 1 and 2 share a close of 12.
            h.Add(New HistoricalDataPoint(10 + i, 12 + i, 9 + i, 10 + i + (i Mod 2), 100, T0.AddMinutes(i)))
        Next
        Return h
    End Function

    ''' <summary>
    ''' The study values are fixed, so the signals this add-in yields can be worked out by hand
    ''' against the closes of Bars().
    ''' </summary>
    Private Class AboveCloseSignal : Inherits SignalBase
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
        Public Bars As HistoricalDataPointChain
        ' A study whose calculation begins at bar 0; a Buy on each bar where it is above the close.
        Public Overrides Function GetData(e As SignalInput) As SignalOutput
            Dim study As New TechnicalDataChain("Study")
            ' With these arguments the three values land on minutes 1, 2 and 3, as the expected
            ' dates in the signal test show. Against closes of 12, 12 and 14, only 12.5 and 14.5
            ' are higher.
            study.LoadData(Bars, 0, 3, {12.5, 11.5, 14.5})
            ' Closes are keyed by date, so each study point is compared with the close of the bar
            ' it sits on, not by position.
            Dim closes = Bars.Data.ToDictionary(Function(b) b.Date, Function(b) b.Close)
            Dim o As New SignalOutput
            o.Data.AddRange(study.Data.Where(Function(p) p.Value > closes(p.Date)).Select(Function(p) New SignalOutputItem(p, SignalOutputItem.EnumSignalType.Buy)))
            Return o
        End Function
    End Class

    ''' <summary>
    ''' This trigger declares only the entry and stop-loss leg interfaces. The trigger tests show
    ''' Triggers answering from those declarations, so Target stays off.
    ''' </summary>
    Private Class EntryStopTrigger : Inherits TriggerBase
        Implements Interfaces.ITriggerEntryOrderLeg, Interfaces.ITriggerStopLossOrderLeg
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
    End Class

    ''' <summary>
    ''' This trigger implements no leg interface, and the library then fires it on every leg.
    ''' </summary>
    Private Class AnyLegTrigger : Inherits TriggerBase
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
    End Class

    Private Class AlertNotification : Inherits NotificationBase
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
        Public Overrides Function GetData(e As NotificationInput) As NotificationOutput
            Dim o As New NotificationOutput
            ' Setting Data to Nothing is how this add-in says there is nothing to send. HasData is
            ' then False, which is what the throttling test reads.
            If e.CanProcessNotification(Now()) Then o.FromInput(e) Else o.Data = Nothing
            Return o
        End Function
    End Class

    Private Class OrderHousekeeping : Inherits StrategyUtilityBase
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
        Public Overrides Function GetData(e As StrategyUtilityInput) As StrategyUtilityOutput
            Dim o As New StrategyUtilityOutput
            ' Cancel and Command are the import aliases for the order cancel and order command
            ' classes. This cancel targets legs of root order root1, and two leg IDs are added to
            ' it.
            Dim cancel As New Cancel(Cancel.enumSpecializedCancelOrderAction.Cancel_Only_Targeted_Order_Legs, Cancel.enumSpecializedCancelOrderActionConditions.None, "root1")
            cancel.Add("A1") : cancel.Add("B2")
            ' Items keep this add order, and the round-trip test relies on it when it picks
            ' back(0), back(1) and back(3).
            o.Add(cancel)
            o.Add(New Command With {.Order_Command = Command.enumSpecializedOrderAction.Close_Positions_By_Symbol, .Symbol = "SPY"})
            o.Add(New StrategyUtilityOrderAdjustment With {.orderedQuantity = 50})
            o.Add(New StrategyUtilityItemKeyValuePair With {.Key = "score", .Value = 0.75})
            o.Add(New StrategyUtilityItemStatus(True))
            Return o
        End Function
    End Class

    Private Class TableInput : Inherits OnDemandDataProviderInput
    End Class

    ''' <summary>
    ''' Returns a two-column table. Which column becomes which bar field is decided by the input's
    ''' DatatableMapping, which the caller sets.
    ''' </summary>
    Private Class TableProvider : Inherits OnDemandDataProvider(Of TableInput)
        Public Overrides ReadOnly Property AddinInfo As AddinClassInfo = New AddinClassInfo
        Public Overrides Function GetData(e As TableInput) As OnDemandDataProviderOutput
            Dim t As New DataTable
            t.Columns.Add("When", GetType(Date)) : t.Columns.Add("Last", GetType(Decimal))
            t.Rows.Add(T0, 10.5D) : t.Rows.Add(T0.AddMinutes(1), 11.25D)
            Dim o As New OnDemandDataProviderOutput
            ' The mapping passed here is the only link between column positions 0 and 1 and the
            ' Date and Close fields of the bars built later.
            o.SetData(t, e.DatatableMapping)
            Return o
        End Function
    End Class

    Private Class IntervalExtension : Inherits PropertyExtensionInput
        ''' <summary>
        ''' Only properties typed as a bar interval can be targets, so on SignalInput the offered
        ''' list comes down to Interval.
        ''' </summary>
        Public Overrides Function IsValidTargetProperty(p As PropertyInfo) As Boolean
            Return p.PropertyType Is GetType(HistQuoteDataBaseRequest.EnumBarInterval)
        End Function
    End Class

    ''' <summary>
    ''' A minimal carrier for an output value key, used to feed the keys from
    ''' GetPropertyExtensionOutputValueList back in.
    ''' </summary>
    Private Class ValueKey : Implements Interfaces.IPropertyExtensionOutputValueInputType
        Public Property Output_Value_Key As String Implements Interfaces.IPropertyExtensionOutputValueInputType.Output_Value_Key
    End Class

    ''' <summary>
    ''' Builds a reference to a SignalInput property from source S1. The box tests show that
    ''' mappings sharing a group key are shown and removed together.
    ''' </summary>
    Private Shared Function Map(name As String, Optional group As String = Nothing) As PropertyMappingReference
        Return New PropertyMappingReference With {.SourceGUID = "S1", .TypeName = GetType(SignalInput).FullName, .PropertyName = name, .GroupedMappingKey = group}
    End Function

    <Fact>
    Public Sub SignalBuysWhereItsStudyIsAboveTheClose()
        Dim o = DirectCast(New AboveCloseSignal With {.Bars = Bars()}, ISignalAddin).GetData(New SignalInput)
        Assert.Equal({(T0.AddMinutes(1), 12.5D), (T0.AddMinutes(3), 14.5D)}, o.Data.Select(Function(s) (s.Date, s.Value)))
    End Sub

    <Fact>
    Public Sub TriggerFiresOnlyTheLegsItDeclares()
        Dim t As TriggerBase = New EntryStopTrigger
        Assert.True(t.Triggers(TriggerBase.EnumOrderLegType.Entry))
        Assert.True(t.Triggers(TriggerBase.EnumOrderLegType.StopLoss))
        Assert.False(t.Triggers(TriggerBase.EnumOrderLegType.Target))
    End Sub

    <Fact>
    Public Sub PriceLevelChainTakesTheChosenPriceAndLaterValues()
        ' Built from highs, the chain starts with one point per bar: 12, 13, 14 and 15.
        Dim c As New PriceLevelDataChain("Highs", Bars(), HistoricalDataPoint.EnumPricePointType.Highs)
        Assert.Equal({12D, 13D, 14D, 15D}, c.Data.Select(Function(p) p.Value))
        ' Arguments 1 and 2 append two points, on minutes 2 and 3, and the value 22 is not used.
        ' The four original points stay, hence Skip(4).
        c.LoadData(Bars(), 1, 2, {20.0, 21.0, 22.0})
        Assert.Equal({(T0.AddMinutes(2), 20D), (T0.AddMinutes(3), 21D)}, c.Data.Skip(4).Select(Function(p) (p.Date, p.Value)))
    End Sub

    <Fact>
    Public Sub BoxKeepsItsPropertyMappingsThroughSaveAndLoad()
        Dim box As New BoxInput
        box.Header.Title = "My box"
        Dim host As Interfaces.IHandlePropertyExtensionMapRequest = box
        host.AddProperty(Map("Interval"))
        host.AddProperty(Map("Time_Span", "G"))
        host.AddProperty(Map("Symbol", "G"))
        ' Interval mapped again under group H takes the place of the ungrouped Interval rather
        ' than adding a fourth entry, so it comes first after loading.
        host.AddProperty(Map("Interval", "H"))
        ' Removing by name and group takes out only Time_Span, and Symbol keeps group G.
        host.RemoveProperty(Map("Time_Span", "G"))
        Dim loaded As New BoxInput
        ' Save and Load carry both the header and the mapping list, in order.
        loaded.Load(box.Save)
        Assert.Equal("My box", loaded.Header.Title)
        Assert.Equal({"Interval:H", "Symbol:G"}, loaded.MappedProperties.Select(Function(m) m.PropertyName & ":" & m.GroupedMappingKey))
    End Sub

    <Fact>
    Public Sub NotificationIsThrottledByCountAndInterval()
        Dim addin As New AlertNotification
        Dim input As New NotificationInput With {.Message = "Crossed", .Times_To_Emit_Message = 2, .Frequency_In_Minutes = 5}
        Dim sent = Function(minute As Integer)
                       ' Uses a backtesting route with a set current time, so each call is judged
                       ' at T0 plus the given minute, as the expected results show.
                       addin.SetDataSourceContext(New DataSourceContext With {.Route = AddInDataApplication.EnumDataSourceRoute.BackTesting, .CurrentTime = T0.AddMinutes(minute)})
                       Return DirectCast(addin, INotificationAddin).GetData(input).HasData
                   End Function
        ' With a cap of 2 messages every 5 minutes: minute 0 sends; minute 3 is under 5 minutes
        ' later and is refused; minute 6 sends the second and last message; minute 20 finds the
        ' count used up.
        Assert.Equal({True, False, True, False}, {0, 3, 6, 20}.Select(sent))
    End Sub

    <Fact>
    Public Sub StrategyUtilityItemsComeBackFromTheirSavedXml()
        Dim o = DirectCast(New OrderHousekeeping, IStrategyUtilityAddin).GetData(New StrategyUtilityInput)
        ' CreateObjectInstance rebuilds each item from its own saved XML alone, and saving the
        ' rebuilt item must give identical XML.
        Dim back = o.Items.Select(Function(i) DirectCast(SuperSubBaseAbstract.CreateObjectInstance(i.Save), StrategyUtilityOutputItem)).ToList
        Assert.Equal(o.Items.Select(Function(i) i.Save.ToString), back.Select(Function(i) i.Save.ToString))
        Assert.Equal({"A1", "B2"}, DirectCast(back(0), Cancel).ListOfOrderIDsToCancel)
        Assert.Equal("SPY", DirectCast(back(1), Command).Symbol)
        Assert.Equal(0.75, DirectCast(back(3), StrategyUtilityItemKeyValuePair).Value)
    End Sub

    <Fact>
    Public Sub ServiceRunsAgainOnlyOnceItsRateLimitHasPassed()
        Dim map As New ProviderServicesMap
        ' An equity quote service with a one-minute rate limit.
        Dim d As New ProviderServicesMapDetail(ProviderBase.EnumProviderServices.Equity_Quote, 1) With {.RateLimit = TimeSpan.FromMinutes(1)}
        map.Services.Add(d)
        ' Right after the services start, the one-minute limit keeps CanExecute False.
        map.StartServicesIfNotRunning()
        Assert.False(d.CanExecute)
        ' Shrinking the limit to 1 ms and then sleeping 20 ms puts the check well past it. Setting
        ' Disabled afterwards overrides the time check.
        d.RateLimit = TimeSpan.FromMilliseconds(1)
        Thread.Sleep(20)
        Assert.True(d.CanExecute)
        d.Disabled = True
        Assert.False(d.CanExecute)
    End Sub

    <Fact>
    Public Sub PriceLevelsTakeTheNamedPricePoint()
        Dim levels As New PriceLevelOutput(Bars(), HistoricalDataPoint.EnumPricePointType.Highs)
        ' From highs, the first level is the first bar's 12 at T0 and the last is the fourth bar's
        ' 15.
        Assert.Equal({(T0, 12D), (T0.AddMinutes(3), 15D)}, {levels.Data.First, levels.Data.Last}.Select(Function(l) (l.Date, l.Value)))
    End Sub

    <Fact>
    Public Sub OnDemandProviderTableBecomesBars()
        Dim input As New TableInput
        ' Date comes from column 0 and Close from column 1 of the provider's table. Fields left
        ' unmapped are not asserted.
        input.DatatableMapping(HistoricalDataPoint.EnumHistoricalDatapointFields.Date) = 0
        input.DatatableMapping(HistoricalDataPoint.EnumHistoricalDatapointFields.Close) = 1
        Dim bars = New TableProvider().GetData(input).ToHistoricalData
        Assert.Equal({(T0, 10.5D), (T0.AddMinutes(1), 11.25D)}, bars.Data.Select(Function(b) (b.Date, b.Close)))
    End Sub

    <Fact>
    Public Sub PropertyExtensionReadsFirstOrLastValueOfAnOutput()
        Dim input As New SignalInput
        ' One key is made per entry the input offers. The assertion below shows there are two, the
        ' first reading the first value and the second the last.
        Dim keys = input.GetPropertyExtensionOutputValueList.Select(Function(k) New ValueKey With {.Output_Value_Key = k.Key}).ToList
        Dim study As New TechnicalOutput(Bars(), HistoricalDataPoint.EnumPricePointType.Closes)
        ' Closes run 10, 12, 12, 14, so the first and last values are 10 and 14.
        Assert.Equal({10.0, 14.0}, keys.Select(Function(k) input.GetPropertyExtensionOutputValue(k, study).Data))
        Dim utility As New StrategyUtilityOutput
        utility.Add(New StrategyUtilityItemKeyValuePair With {.Key = "score", .Value = 0.75})
        ' On a strategy utility output, the first key reads the key-value item's 0.75.
        Assert.Equal(0.75, input.GetPropertyExtensionOutputValue(keys(0), utility).Data)
    End Sub

    <Fact>
    Public Sub AddinInfoComesBackFromItsMinimalDescription()
        Dim a As New AddinClassInfo With {.UniqueGUID = "g1", .FullNameSpaceClassName = "Ns.Cross", .Path = Path.Combine(Path.GetTempPath, "cross.dll"), .Title = "Cross"}
        Dim b As New AddinClassInfo
        ' Round trip through the short text form. The four compared fields must all survive it.
        b.FromMinimalDescription(a.ToMinimalDescription)
        Assert.Equal({a.UniqueGUID, a.FullNameSpaceClassName, a.Path, a.Title}, {b.UniqueGUID, b.FullNameSpaceClassName, b.Path, b.Title})
    End Sub

    <Fact>
    Public Sub SymbolSelectorSettingTakesTheFilterOfASelectorInputOnly()
        Dim s As New SymbolSelectorSetting With {.Input = New InputBase}
        ' An input that is not a SymbolSelectorInput has no filter of its own, so First is
        ' reported.
        Assert.Equal(SymbolSelectorInput.EnumFinalSymbolSelectionFilterType.First, s.Filter)
        s.Input = New SymbolSelectorInput With {.Filter = SymbolSelectorInput.EnumFinalSymbolSelectionFilterType.Last}
        Assert.Equal(SymbolSelectorInput.EnumFinalSymbolSelectionFilterType.Last, s.Filter)
    End Sub

    <Fact>
    Public Sub PropertyExtensionOffersTheParentInputsValidProperties()
        Dim ext As New IntervalExtension
        ' The extension looks for target properties on the input of the parent condition, reached
        ' through the child it is given as its current context.
        Dim parent As New MarketCondition With {.Input = New SignalInput}
        Dim child As New MarketCondition
        parent.Add(child)
        ' The handler takes the context ByRef and sets Current, which is how the extension learns
        ' where it sits.
        AddHandler ext.OnRequestAddinContext, Sub(ByRef c As Arguments.AddinEditorContext) c.Current = child
        Assert.Equal({"Interval"}, ext.GetCustomDataFormList(NameOf(ext.Target_Property)).Select(Function(k) k.Key))
    End Sub

    ' Rules the add-in jobs rest on.

    <Fact>
    Public Sub StudyLoadAddsNothingWithTooFewValuesAndKeepsEarlierItems()
        Dim c As New TechnicalDataChain("Opens", Bars(), HistoricalDataPoint.EnumPricePointType.Opens)
        ' Arguments 2 and 3 with only two values add nothing, so the four opens built above are
        ' all that remain.
        c.LoadData(Bars(), 2, 3, {1.0, 2.0})
        Assert.Equal({10D, 11D, 12D, 13D}, c.Data.Select(Function(p) p.Value))
    End Sub

    <Fact>
    Public Sub TriggerDeclaringNoLegFiresEveryLeg()
        Dim t As TriggerBase = New AnyLegTrigger
        ' Checks every value of the leg enum, so a leg type added later is covered too.
        Assert.All([Enum].GetValues(GetType(TriggerBase.EnumOrderLegType)).Cast(Of TriggerBase.EnumOrderLegType), Sub(l) Assert.True(t.Triggers(l)))
    End Sub

    <Fact>
    Public Sub BoxFormShowsOneEntryPerGroupAndDropsWhatTheHostCannotResolve()
        Dim box As New BoxInput
        For Each m In {Map("Interval"), Map("Time_Span", "G"), Map("Symbol", "G"), Map("Missing")}
            box.AddProperty(m)
        Next
        Dim source As New SignalInput
        ' Missing is left unresolved, so no property can be supplied for it.
        AddHandler box.OnChildPropertyMappingRequest, Sub(m) If m.PropertyName <> "Missing" Then m.Property = New PropertyInfoShell(m) With {.SourceObject = source}
        ' Every reference is reported as existing, so the only thing that drops Missing is its
        ' lack of a property.
        AddHandler box.OnRequestPropertyMappingReferenceValidateOfExistence, Sub(m As PropertyMappingReference, ByRef exists As Boolean) exists = True
        ' Time_Span and Symbol share group G, so the form shows only the first of them. Missing
        ' has no property and is left out.
        Dim form = box.GenerateMultipleProperties(GetType(BoxInput).GetProperty("Settings_1"))
        Assert.Equal({"Interval", "Time_Span"}, form.Select(Function(p) p.Name))
        ' Generating the form also took Missing out of the mapping list, while the other three
        ' remain.
        Assert.Equal({"Interval", "Time_Span", "Symbol"}, box.MappedProperties.Select(Function(m) m.PropertyName))
        ' Item 1 is Time_Span in group G, and RemoveAllProperty takes Symbol with it.
        box.RemoveAllProperty(box.MappedProperties(1))
        Assert.Equal({"Interval"}, box.MappedProperties.Select(Function(m) m.PropertyName))
        ' Marked items are left out of the saved XML, so the loaded box has no mappings.
        box.MappedProperties(0).MarkForRemoval()
        Dim loaded As New BoxInput
        loaded.Load(box.Save)
        Assert.Empty(loaded.MappedProperties)
    End Sub

    <Fact>
    Public Sub NotificationFrequencyRules()
        ' Never refuses from the very first call.
        Assert.False(New NotificationInput With {.Frequency = NotificationInput.EnumNotificationFrequency.Never}.CanProcessNotification(T0))
        Dim always As New NotificationInput With {.Frequency = NotificationInput.EnumNotificationFrequency.Always, .Times_To_Emit_Message = 1}
        ' Always sends on every call, even past a cap of one.
        Assert.True(always.CanProcessNotification(T0) AndAlso always.CanProcessNotification(T0))
        Dim once As New NotificationInput With {.Times_To_Emit_Message = 1}
        ' With a cap of one and no interval, the first call sends and a later one is refused.
        Assert.Equal({True, False}, {T0, T0.AddHours(1)}.Select(AddressOf once.CanProcessNotification))
        Dim uncapped As New NotificationInput With {.Frequency_In_Minutes = 5}
        ' With no cap and a 5-minute interval, minutes 0, 6 and 12 are each at least 5 minutes
        ' apart, so all three send.
        Assert.Equal({True, True, True}, {0, 6, 12}.Select(Function(m) uncapped.CanProcessNotification(T0.AddMinutes(m))))
        Dim reloaded As New NotificationInput
        ' The last send time, minute 12, survives Save and Load. Minute 14 is 2 minutes after it
        ' and is refused; minute 18 is 6 minutes after and sends.
        reloaded.Load(uncapped.Save)
        Assert.Equal({False, True}, {14, 18}.Select(Function(m) reloaded.CanProcessNotification(T0.AddMinutes(m))))
    End Sub

    <Fact>
    Public Sub OrderAdjustmentExpiresOffsetBarsAfterTheSnappedTimeOrOffsetUnitsLater()
        Dim a As New StrategyUtilityOrderAdjustment With {.Expiration_Interval = HistQuoteDataBaseRequest.EnumBarInterval._5_Minute, .Expiration_Offset = 2}
        ' 150 s past 9:30 falls in the 9:30 five-minute bar. Two bars on from there is 9:40, which
        ' is T0 plus 10 minutes.
        Assert.Equal(T0.AddMinutes(10), a.GetExpiration(T0.AddSeconds(150)))
        a.Expiration_Unit = StrategyUtilityOrderAdjustment.EnumExpirationType.Hours
        ' With an hours unit, the offset of 2 counts plain hours from the given time, with no
        ' snapping.
        Assert.Equal(T0.AddHours(2), a.GetExpiration(T0))
    End Sub

    <Fact>
    Public Sub PropertyExtensionValueRules()
        Dim input As New SignalInput
        Dim key As New ValueKey With {.Output_Value_Key = "no such key"}
        ' An unknown key on an output with no values gives an error result.
        Assert.True(input.GetPropertyExtensionOutputValue(key, New StrategyUtilityOutput).HasErrors)
        Dim status As New StrategyUtilityOutput
        status.Add(New StrategyUtilityItemStatus(True))
        ' A status item carries no number, so there is still nothing to read.
        Assert.True(input.GetPropertyExtensionOutputValue(key, status).HasErrors)
        Dim emptySeries As New TechnicalOutput
        emptySeries.Data.Add(New TechnicalDataChain("empty"))
        ' A series with no points also gives an error.
        Assert.True(input.GetPropertyExtensionOutputValue(key, emptySeries).HasErrors)
        ' Once values exist, the unknown key yields the last one, here the last close of 14.
        Assert.Equal(14.0, input.GetPropertyExtensionOutputValue(key, New TechnicalOutput(Bars(), HistoricalDataPoint.EnumPricePointType.Closes)).Data)
        Dim signals As New SignalOutput
        signals.Data.Add(New SignalOutputItem(3D, T0, SignalOutputItem.EnumSignalType.Sell))
        ' A signal output yields its item's value, 3.
        Assert.Equal(3.0, input.GetPropertyExtensionOutputValue(key, signals).Data)
        Dim pattern As New CandleStickPatternOutput
        pattern.Data.Add(New CandleStickPatternOutputItem(Bars().Data.Last))
        ' A pattern item built from the last bar yields that bar's close, 14.
        Assert.Equal(14.0, input.GetPropertyExtensionOutputValue(key, pattern).Data)
    End Sub

    <Fact>
    Public Sub RateLimitRules()
        Dim d As New ProviderServicesMapDetail With {.RateLimit = TimeSpan.FromMinutes(1)}
        ' A one-minute limit holds back even a detail that has never run, while a zero limit lets
        ' it run.
        Assert.False(d.CanExecute)
        d.RateLimit = TimeSpan.Zero
        Assert.True(d.CanExecute)
        d.Disabled = True
        Assert.False(d.CanExecute)
        Dim counts As New List(Of Integer)
        For i = 1 To 4
            ' The counter climbs by one and wraps to 0 on reaching the given 3, giving 1, 2, 0, 1.
            d.IncrementInterval(3)
            counts.Add(d.Interval)
        Next
        Assert.Equal({1, 2, 0, 1}, counts)
    End Sub

End Class
