' A Windows Forms demo that drives one LinxClient. Each button handler calls one area of the
' client (Order, Data, Account, Monitor, SystemInfo, Configuration, add-ins) and reports the
' result in message boxes. Handlers run on the UI thread and wait for each client call to return,
' so the buy handler's polling loop freezes the form for up to 30 seconds. State shared across
' handlers is the client itself, its Configuration.Host (written by the host buttons, read by
' CheckConnection), the _Order field rewritten by every template load, and RemoteComputerHostInfo,
' which remembers the last host typed in.
Imports System.IO
Imports garleDor.Data
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Linx.API
Imports garleDor.Linx.Client
Imports garleDor.Response
Imports System.Reflection
Imports garleDor.Addin

Public Class Form1
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind the order placed, cancelled and rejected
    ''' handlers to this single client instance, which every other handler also uses.
    ''' </summary>
    WithEvents LinxClient1 As New LinxClient
    ''' <summary>
    ''' Mirrors the latest GetOrderFromTemplate result. It is set to a new Order at the start of
    ''' each load and to Nothing on every failure path, so a failed load also clears an earlier good
    ''' template.
    ''' </summary>
    Private _Order As Order

    ''' <summary>
    ''' Loads the default template name; btnLoadFromFile and Button3_Click_1 use it, and Button8
    ''' offers the same name as its InputBox default.
    ''' </summary>
    Private Function GetOrderFromTemplate() As Order
        Return GetOrderFromTemplate("templateOrder.ids_Order")
    End Function
    ''' <summary>
    ''' Returns the loaded Order, or Nothing when the file is missing or fails to load or throws,
    ''' after a message box. The result is also stored in _Order. The template is looked up in the
    ''' folder of the executing assembly.
    ''' </summary>
    Private Function GetOrderFromTemplate(Name As String) As Order
        _Order = New Order
        ' The template is found from the folder that holds the executing assembly's file, not from
        ' the current working directory.
        Dim _fileinfo As New FileInfo(Assembly.GetExecutingAssembly.Location)
        Try
            ' Name is joined to the folder as plain text. For example, folder C:\App and name
            ' a.ids_Order give C:\App\a.ids_Order.
            Dim _filelocation = _fileinfo.Directory.FullName + "\" + Name

            If IO.File.Exists(_filelocation) Then
                ' The Boolean from LoadFromFile picks the message. On False, the partly filled
                ' Order is dropped, so callers only ever get a loaded order or Nothing.
                If _Order.LoadFromFile(_filelocation) Then
                    MessageBox.Show("Template Loaded!")
                Else
                    MessageBox.Show("Template Not loaded!")
                    _Order = Nothing
                End If
            Else
                MessageBox.Show("Path To template doesn't exist")
                _Order = Nothing
            End If
        Catch ex As Exception
            ' Exceptions from building the path, the existence check or LoadFromFile all land
            ' here, and each is shown with its message.
            MessageBox.Show("Problem loading template file : 1013 " + ex.Message)
            _Order = Nothing
        End Try

        Return _Order
    End Function

    ''' <summary>
    ''' Shared, so it needs no form instance.
    ''' </summary>
    Public Shared Function ConvertFromOptionSymbologyTo_OCCFormat(optionSymbol As String) As String
        Dim optionQuote As New Quote
        ' The shared conversion fills optionQuote, which is passed in. The fields read on the next
        ' line come from that call.
        Quote.ConvertFromOptionSymbology(optionQuote, optionSymbol)
        ' The underlier is upper-cased and padded to six characters, and its length is cut from
        ' the front of symbol. For example, underlier "abc" and symbol "ABC999" give ".ABC   999".
        Return String.Format(".{0}{1}", optionQuote.optionUnderlier.ToUpper().PadRight(6), optionQuote.symbol.Remove(0, optionQuote.optionUnderlier.Length))
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ConvertFromOptionSymbologyTo_OCCFormat("SPY160715C00213000")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        LinxClient1.Monitor.UnSubscribeToEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Data holds the success flag. Errors are read only on failure, and only the first Problem
        ' is shown.
        Dim subscribed = LinxClient1.Monitor.SubscribeToEvents()
        If subscribed.Data Then
            MessageBox.Show("Events will be published to the client form")
        Else
            MessageBox.Show("Events didn't connect")
            If subscribed.Errors.Any Then
                MessageBox.Show(subscribed.Errors.FirstOrDefault.Problem)
            End If
        End If
    End Sub

    Private Sub LinxClient1_OnOrderCancelledEvent(e As GenericResponse(Of OrderList)) Handles LinxClient1.OnOrderCancelledEvent
        ' Each event's Data is the OrderList entry concerned. Only its orderId is reported, and
        ' the two handlers below follow the same pattern.
        Dim orderItem As OrderList = e.Data
        MessageBox.Show("On Order Cancelled Event " & orderItem.orderId)
    End Sub

    Private Sub LinxClient1_OnOrderPlacedEvent(e As GenericResponse(Of OrderList)) Handles LinxClient1.OnOrderPlacedEvent
        Dim orderItem As OrderList = e.Data
        MessageBox.Show("On Order Placed Event " & orderItem.orderId)
    End Sub

    Private Sub LinxClient1_OnOrderRejectedEvent(e As GenericResponse(Of OrderList)) Handles LinxClient1.OnOrderRejectedEvent
        Dim orderItem As OrderList = e.Data
        MessageBox.Show("On Order Rejected Event " & orderItem.orderId)
    End Sub

    Private Sub btnPlaceBuyOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlaceBuyOrder.Click
        ' Builds a limit buy of one share of FB at a limit price of 1 on the practice account,
        ' with term Open.
        Dim Order As New Order
        Dim TradeOrder As GenericResponse(Of Order)
        With Order
            .priceType = OrderBase.EnumPriceType.Limit
            .limitPrice = 1
            .symbol = "FB"
            .orderAction = OrderBase.enumOrderAction.Buy
            .orderType = OrderBase.EnumOrderType.Limit
            .orderTerm = OrderBase.EnumOrderTerm.Open
            .orderedQuantity = 1
            .accountID = AccountBase.GetPracticeAccountIDShared
        End With
        ' Captured before PlaceOrder, so the 30-second wait below also counts the time the
        ' placement call took.
        Dim placedAt = Now
        TradeOrder = LinxClient1.Order.PlaceOrder(Order)
        ' Errors are checked before Data is read. Only the first error is shown, and the handler
        ' stops.
        If TradeOrder.HasErrors Then
            MessageBox.Show(TradeOrder.Errors.First.Problem)
            Exit Sub
        End If
        Dim BuyOrder As Order = TradeOrder.Data
        ' The clientOrderId comes from the Order returned in the response, not from the local
        ' Order built above.
        Dim Id As String = BuyOrder.clientOrderId
        MessageBox.Show(Id)

        'Wait for a limit order to be executed.
        Dim orderlist = LinxClient1.Order.GetOrderList(Order.accountID)
        ' Starting at Nothing makes the loop run at least once, as long as less than 30 seconds
        ' have passed since placedAt.
        Dim executedOrder As OrderList = Nothing
        ' With 500 ms sleeps, the loop makes roughly 60 passes at most (30 s / 0.5 s), fewer when
        ' each GetOrderList call takes time.
        While executedOrder Is Nothing AndAlso Now.Subtract(placedAt).TotalSeconds < 30
            orderlist = LinxClient1.Order.GetOrderList(Order.accountID)
            ' Blocks the UI thread, polling every 500 ms. The loop ends when the list holds an
            ' executed order that enters a trade, or 30 seconds after the order was placed. That
            ' match can be any such order in the account, not just the one placed above.
            ' LastOrDefault takes the last match in list order.
            executedOrder = (From OrderinList In orderlist Where (OrderinList.orderStatus = OrderBase.EnumOrderStatus.Executed AndAlso OrderinList.IsEnteringTrade()) Select OrderinList).LastOrDefault
            Threading.Thread.Sleep(500)
        End While
        ' Nothing here means the 30-second window ran out with no match.
        If executedOrder IsNot Nothing Then
            MessageBox.Show("Order Status " + executedOrder.orderStatus.ToString)
        Else
            MessageBox.Show("There is no executed orders at this time.")
        End If

    End Sub

    Private Sub btnPlaceSellOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlaceSellOrder.Click
        ' Builds a sell of 1000 FB shares on the practice account, with priceType Market,
        ' orderType Limit and limitPrice 70. The errors check below follows the buy handler's
        ' pattern.
        Dim Order = New Order
        Dim tradeorder As GenericResponse(Of Order)
        With Order
            .priceType = OrderBase.EnumPriceType.Market
            .limitPrice = 70.0!
            .symbol = "FB"
            .orderAction = OrderBase.enumOrderAction.Sell
            .orderType = OrderBase.EnumOrderType.Limit
            .orderTerm = OrderBase.EnumOrderTerm.Open
            .orderedQuantity = 1000
            .accountID = AccountBase.GetPracticeAccountIDShared
        End With
        tradeorder = LinxClient1.Order.PlaceOrder(Order)
        If tradeorder.HasErrors Then
            MessageBox.Show(tradeorder.Errors.First.Problem)
            Exit Sub
        End If
        Dim SellOrder As Order = tradeorder.Data
    End Sub

    Private Sub btnGetQuote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetQuote.Click
        ' There is no wait or retry. If IsDataReady is false, the user is simply asked to click
        ' again.
        Dim quote = LinxClient1.Data.Quote("AAPL")
        If quote.IsDataReady Then
            ' Each of the first three values gets its own line break, so name, bid, ask and price
            ' appear on separate lines.
            MessageBox.Show(String.Format("Name : {0} Bid : {1} Ask : {2} Price : {3}", quote.companyName & vbNewLine, quote.bid & vbNewLine, quote.ask & vbNewLine, quote.lastTrade))
        Else
            MessageBox.Show("Try again the quote info is not ready yet.")
        End If
    End Sub

    Private Sub btnSystemInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSystemInfo.Click
        CheckConnection()
    End Sub

    Private Sub btnGetAccounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAccounts.Click
        Dim accounts = LinxClient1.Account.GetAccounts()
        ' Returning before Clear leaves any earlier entries in the combo box when no accounts come
        ' back.
        If accounts.Count = 0 Then
            MessageBox.Show("No Accounts exist")
            Return
        End If
        cmbAccountsList.Items.Clear()
        ' DisplayMember and ValueMember are set before the accounts are added, so each item shows
        ' its DisplayName property.
        cmbAccountsList.DisplayMember = "DisplayName"
        cmbAccountsList.ValueMember = "accountID"
        For Each account In accounts
            cmbAccountsList.Items.Add(account)
        Next
        ' Index 0 is valid here because the Count check above guarantees at least one item was
        ' added.
        cmbAccountsList.SelectedIndex = 0
    End Sub

    Private Sub btnQueryAccountPositions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryAccountPositions.Click
        Dim id As New List(Of String)
        id.Add("Previously Captured Order ID #1")
        id.Add("Previously Captured Order ID #2")
        id.Add("Previously Captured Order ID #etc")

        ' Uses the shared practice account ID. Reaching the loop below needs a non-zero Count.
        Dim accountPositions = LinxClient1.Order.GetAccountPositionsPerAccountID(AccountBase.GetPracticeAccountIDShared)
        If accountPositions.Count = 0 Then
            MessageBox.Show("No account positions found.")
            Exit Sub
        End If

        For Each position In accountPositions
            If position IsNot Nothing Then
                'Do something with the account positions
            End If

        Next

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' vbNewLine puts the executing assembly's version on a second line of the title label.
        lbl_linxTitle.Text = String.Format("Linx API : Client Examples : {0}Version {1}", vbNewLine, System.Reflection.Assembly.GetExecutingAssembly.GetName().Version)
    End Sub


    Private Sub btnGetHistoricalData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetHistoricalData.Click
        'GetData
        Dim quotedata = LinxClient1.Data.OHLC("AAPL", HistQuoteDataBaseRequest.EnumBarInterval._5_Minute, Now)
        ' The start time is built by joining yesterday's short date with a fixed 9:30 AM and
        ' parsing it with CDate, so it follows the current culture's date format.
        Dim quotedataFromYesterday = LinxClient1.Data.OHLC("AAPL", HistQuoteDataBaseRequest.EnumBarInterval._5_Minute, CDate(Now.AddDays(-1).ToShortDateString + " 9:30:00 AM"))
        ' Requiring more than 17 bars keeps the Skip counts below positive. For example, with 20
        ' bars the code skips 16 and takes 4, and skips 3 and takes 17.
        If quotedata.IsDataReady AndAlso quotedataFromYesterday.IsDataReady AndAlso quotedata.Data.Count > 17 Then
            MessageBox.Show(String.Format("Number of Bars {0}", quotedata.Data.Count))
            For Each bar In quotedata.Data
                ' OK moves on to the next bar, and Cancel stops showing bars.
                If MessageBox.Show(GetCandleData(bar), "", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    Continue For
                Else
                    Exit For
                End If

            Next

            Dim lastbarsofcurrentday = (From x In quotedata.Data Skip quotedata.Data.Count - 4 Take 4).ToList
            Dim candles = (From x In quotedata.Data Skip quotedata.Data.Count - 17 Take 17).ToList

            ' These strings convert implicitly to DateTime. Only their TimeOfDay is used below, so
            ' the filter keeps bars from 2:00 to 3:00 PM inclusive on any date in the data.
            Dim start As DateTime = Now.ToShortDateString + " 2:00:00 PM"
            Dim endTime As DateTime = Now.ToShortDateString + " 3:00:00 PM"


            Dim currenttimeframeCandles = (From x In quotedata.Data Where x.Date.TimeOfDay >= start.TimeOfDay AndAlso x.Date.TimeOfDay <= endTime.TimeOfDay).ToList

            For Each c In lastbarsofcurrentday
            Next
            Exit Sub
        End If
        MessageBox.Show("There is no historical data at this time.")
    End Sub

    Private Function GetCandleData(p As HistoricalDataPoint) As String
        ' Every bar is labelled "Candle 1", and each value ends with a line break.
        Return String.Format("Candle 1 info Open {0} High {1} Low {2} Close {3} Date {4}" & vbNewLine, p.Open & vbNewLine, p.High & vbNewLine, p.Low & vbNewLine, p.Close & vbNewLine, p.Date.ToString & vbNewLine)
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim t As New Order
        ' A new Order is created only to call the instance GetPracticeAccountID; the other
        ' handlers use AccountBase.GetPracticeAccountIDShared.
        Dim positions = LinxClient1.Order.GetAccountPositionsPerAccountID(t.GetPracticeAccountID)
        ' Both a Nothing result and an empty result lead to the "no positions" message.
        If positions IsNot Nothing AndAlso positions.Count > 0 Then
            ' Count is passed to MessageBox.Show and converted implicitly to its text.
            MessageBox.Show(positions.Count)
            Exit Sub
        End If
        MessageBox.Show("There are no positions at this time.")


    End Sub

    Private Sub btnCancelORders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelORders.Click
        Dim orderlist = LinxClient1.Order.GetOrderList(AccountBase.GetPracticeAccountIDShared)
        For Each order In orderlist
            ' Only entries reporting CanCancel are sent, and each is cancelled with its own call,
            ' whereas btnCancelAll uses the single CancelAllOrders call.
            If order.CanCancel Then
                LinxClient1.Order.CancelOrderInOrderList(order)
            End If

        Next
        orderlist = Nothing
    End Sub

    Private Sub btnCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelAll.Click
        Dim accountId As String = AccountBase.GetPracticeAccountIDShared
        LinxClient1.Order.CancelAllOrders(accountId)
    End Sub

    Private Sub btnGetOrderlistExecuted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetOrderlistExecuted.Click
        Dim accountId As String = AccountBase.GetPracticeAccountIDShared
        Dim orderlist = LinxClient1.Order.GetOrderList(accountId)
        ' Treats any order with executedPrice above zero as executed, a different test from the
        ' Executed status used in the buy handler.
        Dim executedOrders = (From o In orderlist Where o.executedPrice > 0).ToList
        If executedOrders.Count > 0 Then
            MessageBox.Show(String.Format("{0} Total executed orders.", executedOrders.Count))
            Exit Sub
        End If
        MessageBox.Show("There are no executed orders at this time.")
    End Sub

    Private Sub btnGetCanceledOrders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCanceledOrders.Click
        Dim accountId As String = AccountBase.GetPracticeAccountIDShared
        Dim orderlist = LinxClient1.Order.GetOrderList(accountId)
        Dim cancelledOrders = (From o In orderlist Where o.IsCancelled()).ToList
        If cancelledOrders.Count > 0 Then
            MessageBox.Show(String.Format("{0} Total cancelled orders", cancelledOrders.Count))
            Exit Sub
        End If
        MessageBox.Show("There is no cancelled orders at this time.")
    End Sub

    Private Sub btnLoadFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadFromFile.Click
        GetOrderFromTemplate()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click


        ' The typed name goes through GetOrderFromTemplate, so it is resolved against the assembly
        ' folder, and failures come back as Nothing after a message.
        Dim order As Order = GetOrderFromTemplate(InputBox("Enter Template Name", "Template", "templateOrder.ids_Order"))
        If order Is Nothing Then
            MessageBox.Show("Template order is not available.")
            Exit Sub
        End If
        order.priceType = OrderBase.EnumPriceType.Market
        order.accountID = AccountBase.GetPracticeAccountIDShared
        ' accountID and BrokerID are set before AlignAccountInfo, which builds its Account from
        ' these two values.
        order.BrokerID = 0
        order.routingDestination = OrderBase.EnumRoutingDestination.SmartRouting
        order.SyncOrderSymbol()
        order.ResetAllIDs()
        order.SyncOrderedQuantity()
        order.AlignAccountInfo(New Account(order.accountID, order.BrokerID))
        Dim resp As GenericResponse(Of Order) = LinxClient1.Order.PlaceOrder(order)
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim order As Order = GetOrderFromTemplate()
        If order Is Nothing Then
            MessageBox.Show("Template order is not available.")
            Exit Sub
        End If
        ' FirstOrDefault keeps only the first child of each point type and gives Nothing when none
        ' exists, which is why each is checked before use.
        Dim parentOrder = (From x In order.Orders Where x.OrderPointType = OrderBase.EnumOrderPointType.Parent).FirstOrDefault
        Dim TakeProfitorder = (From x In order.Orders Where x.OrderPointType = OrderBase.EnumOrderPointType.TakeProfit).FirstOrDefault
        Dim StoplossOrder = (From x In order.Orders Where x.OrderPointType = OrderBase.EnumOrderPointType.StopLoss).FirstOrDefault

        If parentOrder IsNot Nothing Then
            ' These edits change the child order objects inside order.Orders, which came from the
            ' template.
            parentOrder.priceType = OrderBase.EnumPriceType.Limit
            parentOrder.limitPrice = 59.6!
        End If

        If StoplossOrder IsNot Nothing Then
            StoplossOrder.VariablePriceOffset = -0.04!
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        LinxClient1.Data.RemoveAllChartsFromDirectoryCache()

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The host is set before CheckConnection, so the ping and the label text both use
        ' localhost:9000.
        LinxClient1.Configuration.Host = "localhost:9000"
        CheckConnection()
    End Sub
    ''' <summary>
    ''' Shown as the InputBox default on the first use. It then holds whatever was last entered, so
    ''' later prompts start from it.
    ''' </summary>
    Dim RemoteComputerHostInfo As String = "Hostname:Port"
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        RemoteComputerHostInfo = InputBox("Enter Host name on remote computer", "garleDor Linx API", RemoteComputerHostInfo)
        LinxClient1.Configuration.Host = RemoteComputerHostInfo
        CheckConnection()
    End Sub

    Private Sub CheckConnection()
        ' This preset text remains if Ping throws, because the Catch does not reassign it.
        Dim ConnectionInfo As String = "Not Connected to : " & LinxClient1.Configuration.Host
        Try
            Dim resp = LinxClient1.SystemInfo.Ping()
            ' The label is made visible only when Ping returns. On an exception its Text is still
            ' updated, but its visibility is left as it was.
            lblConnectionInfo.Visible = True
            If resp.HasErrors Then
                MessageBox.Show(resp.Errors.First.Problem)
                ConnectionInfo = "Not Connected"
            Else
                MessageBox.Show(String.Format("garleDor is connected {0}Host : {1}", vbNewLine & vbNewLine, LinxClient1.Configuration.Host))
                ConnectionInfo = "Connected to garleDor at : " & LinxClient1.Configuration.Host
            End If
        Catch ex As Exception
            MessageBox.Show("garleDor is not connected!")
        End Try
        lblConnectionInfo.Text = ConnectionInfo
    End Sub


    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Only Errors.Any decides which branch runs.
        Dim response = LinxClient1.LoadAddinsIntoMemory
        If response.Errors.Any Then
            'Handle the errors
        Else
            'Execute code here after a success
        End If
    End Sub
End Class
