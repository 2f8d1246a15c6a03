' Stand-in for the garleDor trading platform: the Master that the library's service facades
' forward to (Master.Applications.Data, .Order, .Account, .SystemInfo, .Monitor), with its
' accounts and market data read from the data folder.
Imports System.Globalization
Imports garleDor.Abstracts
Imports garleDor.Data

Public Class Platform

    Public Sub New(folder As String)
        DataFolder = folder
        Applications = New PlatformApplications(Me)
    End Sub

    Public ReadOnly Property DataFolder As String
    Public ReadOnly Property Applications As PlatformApplications

    ''' <summary>
    ''' The one-minute bars of SYMBOL.csv (Date,Open,High,Low,Close,Volume), oldest first; none
    ''' when there is no such file. Read anew on each call, so bars appended to the file move the
    ''' market.
    ''' </summary>
    Public Function ReadBars(symbol As String) As List(Of HistoricalDataPoint)
        Dim bars As New List(Of HistoricalDataPoint)
        Dim file = Path.Combine(DataFolder, symbol.Trim.ToUpperInvariant & ".csv")
        If symbol.Trim = "" OrElse Not IO.File.Exists(file) Then Return bars
        For Each line In IO.File.ReadAllLines(file)
            Dim f = line.Split(","c)
            If f.Length < 6 OrElse f(0).Trim.ToLowerInvariant = "date" Then Continue For
            Dim n = Function(i As Integer) Decimal.Parse(f(i), CultureInfo.InvariantCulture)
            bars.Add(New HistoricalDataPoint(n(1), n(2), n(3), n(4), CLng(n(5)),
                Date.Parse(f(0), CultureInfo.InvariantCulture)))
        Next
        Return bars.OrderBy(Function(b) b.Date).ToList
    End Function

    ''' <summary>
    ''' The quote of the symbol's latest bar: its close as last, bid and ask, the day's volume, and
    ''' the change from the previous day's last close. IsDataReady only when there is a bar.
    ''' </summary>
    Public Function GetQuote(symbol As String) As Quote
        Dim q As New Quote With {.symbol = symbol.Trim.ToUpperInvariant}
        Dim bars = ReadBars(symbol)
        If bars.Count = 0 Then Return q
        Dim last = bars.Last
        q.lastTrade = CDec(last.Close)
        q.bid = q.lastTrade
        q.ask = q.lastTrade
        q.DateTime = last.Date
        q.totalVolume = bars.Where(Function(b) b.Date.Date = last.Date.Date).Sum(Function(b) b.Volume)
        Dim previous = bars.LastOrDefault(Function(b) b.Date.Date < last.Date.Date)
        If previous IsNot Nothing Then
            q.prevClose = CDec(previous.Close)
            q.Change = q.lastTrade - q.prevClose
            q.ChangePCTN = MarketMath.PercentageChange(q.prevClose, q.lastTrade)
        End If
        q.IsDataReady = True
        Return q
    End Function

End Class

Public Class PlatformApplications

    Public Sub New(p As Platform)
        Data = New DataApplication(p)
        Monitor = New MonitorApplication()
        Account = New AccountApplication(p)
        Order = New OrderApplication(p, Account, Monitor)
        SystemInfo = New SystemInfoApplication(p)
    End Sub

    Public ReadOnly Property Data As DataApplication
    Public ReadOnly Property Order As OrderApplication
    Public ReadOnly Property Account As AccountApplication
    Public ReadOnly Property SystemInfo As SystemInfoApplication
    Public ReadOnly Property Monitor As MonitorApplication

End Class
