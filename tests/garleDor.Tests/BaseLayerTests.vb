Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Collections
Imports garleDor.Data.Collections
Imports garleDor.Linx.API.Configuration
Imports garleDor.Linx.Utility

''' <summary>
''' Each test covers one base-layer behaviour, such as saving and loading, culture handling,
''' collections, alerts or service bindings, using only objects built in memory and temporary files.
''' </summary>
Public Class BaseLayerTests

#Region "Save, load, copy"
    <Fact>
    Public Sub ObjectComesBackFromXmlCopyAndFile()
        Dim alert As New AlertItem With {.Title = "SPY above 400", .Enabled = True, .Target = AlertItem.EnumAlertTarget.Sound,
                                         .Delay = AlertItem.EnumFrequency.Every_Hour, .LastAlerted = New Date(2021, 3, 4, 5, 6, 7)}
        ' A GUID in the name keeps runs from sharing a file, and the file is deleted right after
        ' loading.
        Dim file As String = Path.Combine(Path.GetTempPath(), "garleDor-" & Guid.NewGuid.ToString & ".xml")
        IO.File.WriteAllText(file, alert.Save.ToString)
        Dim fromFile As New AlertItem
        Assert.True(fromFile.LoadFromFile(file))
        IO.File.Delete(file)
        For Each loaded In {SuperSubBaseAbstract.CreateObjectInstance(alert.Save), alert.Copy, fromFile}
            Assert.Equal(alert.Save.ToString, CType(loaded, AlertItem).Save.ToString)
        Next

        Dim limit As New Provider.ProviderServicesMapDetail With {.RateLimit = TimeSpan.FromMilliseconds(1500)}
        ' A TimeSpan of 1.5 s survives the XML round trip intact.
        Assert.Equal(limit.RateLimit, CType(SuperSubBaseAbstract.CreateObjectInstance(limit.Save), Provider.ProviderServicesMapDetail).RateLimit)
        Dim pattern As New CandleStickPatternOutput("Hammer")
        pattern.SetPropertyByName("Flag_Color", "#FF008000")
        Assert.Equal("#FF008000", CType(pattern.Copy, CandleStickPatternOutput).GetValueByName("Flag_Color").ToString)
        Dim level As New PriceLevelOutput
        ' The pen is set from colour-comma-thickness text and comes back as an object with Brush
        ' and Thickness, read late-bound here.
        level.SetPropertyByName("Pen", "#FFFF0000,2.5")
        Dim pen As Object = CType(level.Copy, PriceLevelOutput).GetValueByName("Pen")
        Assert.Equal("#FFFF0000 2.5", pen.Brush.Color.ToString & " " & CStr(pen.Thickness))
    End Sub

    <Fact>
    Public Sub SavedNumbersComeBackUnderADecimalCommaCulture()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' German culture writes decimals with a comma, yet the text "1.5" and saved numbers must
        ' still read back as 1.5.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim level As New PriceLevelOutput
            level.SetPropertyByName("Pen", "#FFFF0000,1.5")
            Assert.Equal(1.5, CType(level.Copy, PriceLevelOutput).GetValueByName("Pen").Thickness)
            Dim bar As New Data.HistoricalDataPoint(1.5D, 2.5D, 0.5D, 1.25D, 10, New Date(2020, 3, 2, 9, 30, 0))
            Dim back As New Data.HistoricalDataPoint(bar.Save)
            Assert.Equal((1.5, 2.5, 0.5, 1.25, 10L, bar.Date), (back.Open, back.High, back.Low, back.Close, back.Volume, back.Date))
        Finally
            ' Restoring the culture in Finally keeps a failed assertion from leaving German
            ' culture on the thread for later tests.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub ObjectsInsideALargerDocumentComeBackFromTheXmlSerializer()
        Dim s As New Xml.Serialization.XmlSerializer(GetType(List(Of AlertItem)))
        Dim w As New StringWriter
        s.Serialize(w, New List(Of AlertItem) From {New AlertItem With {.Title = "one"}, New AlertItem With {.Title = "two"}})
        ' Deserialising on a worker means a reader that stops advancing fails after 10 seconds
        ' instead of hanging the run.
        Dim job = Threading.Tasks.Task.Run(Function() CType(s.Deserialize(New StringReader(w.ToString)), List(Of AlertItem)))
        Assert.True(job.Wait(10000), "the reader did not move past the first object")
        Assert.Equal({"one", "two"}, job.Result.Select(Function(a) a.Title))
    End Sub

    <Fact>
    Public Sub LoadingFollowsTheValueRules()
        ' Copy of an object that derives straight from SuperSubBaseAbstract.
        Dim bench As New Benchmark("fill", "Fill time") With {.TotalMilliseconds = 12}
        Dim copy = CType(bench.Copy, Benchmark)
        Assert.Equal("Fill time 12", copy.Title & " " & copy.TotalMilliseconds)

        ' A plain number is read as milliseconds since the Unix epoch. 86,400,000 ms is one day,
        ' so the result is 1970-01-02 UTC, compared in local time.
        copy.SetPropertyByName("Created", "86400000")
        Assert.Equal(New Date(1970, 1, 2, 0, 0, 0, DateTimeKind.Utc).ToLocalTime, copy.Created)
        ' A time with a zone word comes back as the written 10:00, unshifted.
        copy.SetPropertyByName("Created", "2021-01-02 10:00:00 EST")
        Assert.Equal(New Date(2021, 1, 2, 10, 0, 0), copy.Created)
        ' Enum text is matched regardless of case. "-" matches nothing and leaves Log_Unique in
        ' place.
        copy.SetPropertyByName("Style", "log_unique")
        copy.SetPropertyByName("Style", "-")
        ' An unparsable number keeps the old 12.
        copy.SetPropertyByName("TotalMilliseconds", "not a number")
        Assert.Equal(BaseMonitoring.EnumRecordStyle.Log_Unique, copy.Style)
        Assert.Equal(12.0, copy.TotalMilliseconds)
        ' A missing file makes LoadFromFile return False.
        Assert.False(copy.LoadFromFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)))
    End Sub
#End Region

#Region "Finance model, value benchmark"
    <Fact>
    Public Sub FinanceModelScoresTheMeanOfItsInputs()
        Dim model As New FinanceModel
        model.Inputs.Add(New FinanceModelInput With {.Value = 0.2D})
        model.Inputs.Add(New FinanceModelInput With {.Value = 0.4D})
        ' Each input's final value is 1 minus its value in the default range, giving 0.8 and 0.6,
        ' and their mean is 0.7.
        Assert.Equal(0.7D, model.GetFinalValue)
    End Sub

    <Fact>
    Public Sub FinanceInputsAreNormalizedAndClampedToTheirRange()
        Dim input As New FinanceModelInput
        ' (175 − 100) / (200 − 100) = 0.75, and its final value is 1 − 0.75.
        input.SetNormalizedValue(100, 200, 175)
        Assert.Equal(0.75D, input.Value)
        Assert.Equal(0.25D, input.GetFinalValue)
        input.Value = 3
        ' 3 lies past the top of the default range and scores as 1, so its final value is 0.
        Assert.Equal(0D, input.GetFinalValue)
        input.Range.Range_Starts = FinanceModelRange.EnumRangeLImits.Neg_1
        input.Value = 0.5D
        ' With the range starting at Neg_1, a value of 0.5 gives a final value of 0.25.
        Assert.Equal(0.25D, input.GetFinalValue)
        Assert.Equal({FinanceModelRange.EnumRangeMeaning.Bad, FinanceModelRange.EnumRangeMeaning.Mid_Value, FinanceModelRange.EnumRangeMeaning.Good},
                     {0D, 0.5D, 1D}.Select(Function(v) New FinanceModelInput With {.Value = v}.GetSentiment).ToArray)
    End Sub

    <Fact>
    Public Sub ValueBenchmarkComparesItsInput()
        ' 0.5 lies between 0.2 and 0.8, and 0.9 does not. The bounds themselves are not tried.
        Dim bench As New ValueBenchmark With {.Operator = CommonShared.EnumOperatorTypes.Between, .Value1 = 0.2D, .Value2 = 0.8D, .InputValue = 0.5D}
        Assert.True(bench.Result)
        bench.InputValue = 0.9D
        Assert.False(bench.Result)
    End Sub

    <Fact>
    Public Sub ValueBenchmarkKeepsValuesInRange()
        Dim bench As New ValueBenchmark With {.Operator = CommonShared.EnumOperatorTypes.Greater_Than, .Value1 = 5, .InputValue = 0.95D}
        ' The default upper range is 1, so Value1 of 5 is held at 1, and 0.95 is not above it.
        Assert.Equal(1D, bench.Value1)
        Assert.False(bench.Result)
        ' UpperRange is raised first and Value1 is then set again, because the earlier 5 was
        ' already clamped to 1.
        bench.UpperRange = 10
        bench.Value1 = 5
        bench.InputValue = 6
        Assert.True(bench.Result)
    End Sub
#End Region

#Region "Linx binding and address"
    <Fact>
    Public Sub LinxConfigurationGivesEachServiceItsBindingAndAddress()
        Dim config As New LinxServiceConfigurationBase With {.Host = "localhost:9100", .MaxConnections = 7}
        ' The default binding is net.tcp, and MaxConnections and MaxReceivedMessageSize pass
        ' straight to it.
        Dim binding = CType(config.CreateBinding, NetTcpBinding)
        Assert.Equal(7, binding.MaxConnections)
        Assert.Equal(CLng(config.MaxReceivedMessageSize), binding.MaxReceivedMessageSize)
        ' The address is the protocol, the host and the service type's full name.
        Assert.Equal("net.tcp://localhost:9100/garleDor.Addin.AddInDataApplication", LinxUtility.GetServiceFullAddress(config, GetType(AddInDataApplication)))
        Assert.True(LinxUtility.IsLinxServiceObject(GetType(AddInDataApplication)))
        ' The class counts as a service object, but its interface does not.
        Assert.False(LinxUtility.IsLinxServiceObject(GetType(IAddInDataApplicationInterface)))
    End Sub

    <Fact>
    Public Sub LinxHttpBindingsAndNonServices()
        Dim config As New LinxServiceConfigurationBase With {.BindingType = LinxServiceConfigurationBase.EnumBindingType.BasicHttp}
        Assert.IsType(Of BasicHttpBinding)(config.CreateBinding)
        ' With no host set, the address uses localhost:9000.
        Assert.Equal("http://localhost:9000/garleDor.Addin.AddInOrderApplication", LinxUtility.GetServiceFullAddress(config, GetType(AddInOrderApplication)))
        Assert.Equal("https", LinxServiceConfigurationBase.GetProtocol(LinxServiceConfigurationBase.EnumBindingType.BasicHttps))
        ' BasicHttps uses the same binding class, with the https scheme.
        Assert.IsType(Of BasicHttpBinding)(config.CreateBinding(LinxServiceConfigurationBase.EnumBindingType.BasicHttps))
        Assert.Equal("https", config.CreateBinding(LinxServiceConfigurationBase.EnumBindingType.BasicHttps).Scheme)
        Assert.False(LinxUtility.IsLinxServiceObject(GetType(AlertItem)))
    End Sub
#End Region

#Region "Data report"
    <Fact>
    Public Sub DataReportRendersItsDataAsATable()
        Dim data As New Dictionary(Of String, String) From {{"Symbol", "SPY"}, {"P/L", "412.50"}}
        Dim report As New Arguments.DataReportArgument(New Net.Mail.MailAddress("trader@localhost"), data)
        ' The report renders as an HTML table with a Name/Value header and one row per entry.
        Dim message As String = report.ToMessage
        Assert.Contains("<td>Name</td><td>Value</td>", message)
        Assert.Contains("<td>P/L</td><td>412.50</td>", message)
        report.EmailAddress = Nothing
        ' With no email address, the message is empty.
        Assert.Equal("", report.ToMessage)
    End Sub
#End Region

#Region "Collections"
    <Fact>
    Public Sub QueuesKeepTheirLimitAndConstraints()
        Dim limited As New LimitedConcurrentQueue(Of Integer)(3)
        For i = 1 To 5
            ' Once more than 3 items are held, each add drops the oldest, leaving 3, 4, 5.
            limited.AddAndPrune(i)
        Next
        Assert.Equal({3, 4, 5}, limited.ToArray)

        ' The first rule decides what may be added and the second what may be removed, so -1 is
        ' refused on add and 2 can never be removed.
        Dim constrained As New ConcurrentListWithContraints(Of Integer)(Function(i) i > 0, Function(i) i <> 2)
        For Each i In {2, -1, 3, 4}
            constrained.Add(i)
        Next
        constrained.Remove(2)
        Assert.Equal({2, 3, 4}, constrained.ToArray)
        constrained.Remove(3)
        Assert.Equal({2, 4}, constrained.ToArray)
    End Sub

    <Fact>
    Public Sub OwnerKeyedDataIsSeenOnlyByItsOwner()
        Dim data = New AddInDataApplication().StaticData
        Dim key As String = Guid.NewGuid.ToString
        ' Entries are keyed by both key and owner. A second Add under the same pair is refused and
        ' the value stays 5.
        Assert.True(data.Add(key, New OwnershipCrendential(Of Object)("A", 5)))
        Assert.False(data.Add(key, New OwnershipCrendential(Of Object)("A", 6)))
        Assert.Equal(5, data(key, "A"))
        ' Another owner sees Nothing and cannot remove the entry.
        Assert.Null(data(key, "B"))
        data.Remove(key, "B")
        Assert.True(data.ContainsKey(key, "A"))
        data.Remove(key, "A")
        Assert.False(data.ContainsKey(key, "A"))
        Assert.True(data.Add(key & "x", New OwnershipCrendential(Of Object)("A1", 7)))
        ' Key and owner stay separate, so key & "x" with owner A1 does not match key with owner
        ' xA1.
        Assert.False(data.ContainsKey(key, "xA1"))
    End Sub

    <Fact>
    Public Sub ItemRemovedWhileAddingLeavesAtTheCommitWithItsNotice()
        Dim c As New GSObservableCollection(Of BaseAbstract)
        Dim a As New BaseAbstract, b As New BaseAbstract
        Dim removed As New List(Of Object)
        AddHandler c.CollectionChanged, Sub(s, e)
                                            If e.Action = Specialized.NotifyCollectionChangedAction.Remove Then removed.AddRange(e.OldItems.Cast(Of Object))
                                            ' Removing while an add is under way only marks the item.
                                            If e.Action = Specialized.NotifyCollectionChangedAction.Add AndAlso e.NewItems(0) Is b Then c.Remove(a)
                                        End Sub
        ' Adding b raises its notice, and the handler removes a at that point. a leaves when b's
        ' add commits, with a Remove notice, so only b is left.
        c.Add(a)
        c.Add(b)
        Assert.Equal((1, b), (c.Count, c(0)))
        Assert.Equal({a}, removed)
    End Sub

    <Fact>
    Public Sub SessionTravelsWithItsInput()
        Dim input As New PriceLevelInput
        ' Session values are kept as text, so 12 comes back as "12" after Copy.
        input.Session("Stop") = 12
        input.Session("Note") = "trail"
        Dim copy = CType(input.Copy, PriceLevelInput)
        Assert.Equal({"12", "trail"}, {copy.Session("Stop"), copy.Session("Note")})

        Dim other As New Session
        other("Old") = "x"
        ' Load replaces the whole session: Old is gone, and the loaded keys keep their saved
        ' order.
        other.Load(input.Session.Save)
        Assert.Equal({"Stop", "Note"}, other.InnerList.Keys.ToArray)
    End Sub
#End Region

#Region "Alerts, benchmarks, log events"
    <Fact>
    Public Sub AlertSendsThenWaitsItsDelay()
        Dim alert As New AlertItem With {.Enabled = True}
        ' An alert needs at least one market condition before it can send.
        alert.MarketConditions.Add(New MarketCondition)
        Assert.True(alert.CanSendAlert)
        ' Stamping the last update starts the delay, and MoveBackOnline ends the wait.
        alert.TimeStampLastUpdated()
        Assert.False(alert.CanSendAlert)
        alert.MoveBackOnline()
        Assert.True(alert.CanSendAlert)
    End Sub

    <Fact>
    Public Sub AlertStatusAndConditionsRules()
        Dim alert As New AlertItem With {.Enabled = True}
        Assert.False(alert.CanSendAlert)
        alert.MarketConditions.Add(New MarketCondition)
        Assert.True(CType(SuperSubBaseAbstract.CreateObjectInstance(alert.Save), AlertItem).CanSendAlert)
        ' An alert taken offline quietly cannot send and flags that its status needs syncing.
        ' SyncStatus then marks it offline.
        alert.TakeOfflineQuietly()
        Assert.False(alert.CanSendAlert)
        Assert.True(alert.RequiresStatusUpdate)
        alert.SyncStatus()
        Assert.True(alert.IsOffline)
        alert.BringOnline()
        ' Disabling blocks sending even while the alert is online.
        alert.Enabled = False
        Assert.False(alert.CanSendAlert)
    End Sub

    <Fact>
    Public Sub BenchmarkTimesARun()
        Dim bench As New Benchmark("orders")
        bench.Start()
        Threading.Thread.Sleep(20)
        Assert.True(bench.IsRunning)
        bench.Stop()
        ' A second Stop must leave the timer stopped, with the time from the first Stop kept.
        bench.Stop()
        Assert.False(bench.IsRunning)
        ' The lower bound of 15 ms for a 20 ms sleep allows for timer grain.
        Assert.InRange(bench.TotalMilliseconds, 15, 5000)
        Assert.Equal(bench.TotalMilliseconds / 1000, bench.TotalSeconds, 9)
    End Sub

    <Fact>
    Public Sub LogEventCrossesLinxAndReportsItself()
        Dim serializer As New DataContractSerializer(GetType(LogEvent))
        Dim stream As New MemoryStream
        ' Written and read with the data contract serializer.
        serializer.WriteObject(stream, New LogEvent(LogEvent.EnumLogType.Warning, "Feed lost", "Quotes stopped"))
        stream.Position = 0
        Dim received = CType(serializer.ReadObject(stream), LogEvent)
        Assert.Equal("Warning Feed lost Quotes stopped", received.Type.ToString & " " & received.Title & " " & received.Message)
        ' The report lists the event's fields as title/value items, including Type.
        Dim report = received.GetSystemStateReportItem
        Assert.Contains(report.Items, Function(i) i.Title = "Type" AndAlso i.Value = "Warning")
    End Sub
#End Region

End Class
