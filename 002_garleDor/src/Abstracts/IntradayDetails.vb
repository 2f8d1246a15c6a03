Imports System.Xml.Serialization

Namespace Abstracts
    ''' <summary>
    ''' IntradayDetails is an object that handles the intraday buy/sells/trades for this cycle
    ''' </summary>
    <System.Serializable()>
    Public Class IntradayDetails
        Public Property Buys As Integer
        Public Property Sells As Integer
        Public Property IntradayMarketValue As Decimal
        Public Property InitialMarketValue As Decimal
        Public Property CurrentMarketValue As Decimal

        ''' <summary>
        ''' Exact decimal comparison: any difference from the account's net value, even a cent,
        ''' reports that an update is needed.
        ''' </summary>
        Public Function RequiresUpdate(ByVal a As AccountBalance) As Boolean
            Return Me.CurrentMarketValue <> a.netAccountValue
        End Function


    End Class
End Namespace
