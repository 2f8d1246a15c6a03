' Describes one continuous analysis job: the key and strategy identifiers it inherits, a processor
' object, named inputs in a thread-safe dictionary, and timing rules. Two timestamps, both set at
' construction, drive the timing. TimeStampRequest and IsTimedOut detect when no request has
' arrived within TimeOutAfterNoRequest, five minutes by default. TimeStampActivityStart and
' SleepIfNeed pace each pass to ProcessFrequency.
Imports garleDor.Addin
Imports System.Collections.Concurrent
Imports GSObservable

Namespace Arguments
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class ContinuousAnalysisRequest : Inherits ContinuousAnalysisKey
        Public Processor As Object
        Public Input As ConcurrentDictionary(Of String, InputBase) = New ConcurrentDictionary(Of String, InputBase)
        Public ProcessFrequency As TimeSpan = New TimeSpan 'By default no processing frequency and proocess as event are fired

        Public TimeOutAfterNoRequest As TimeSpan = New TimeSpan(0, 5, 0)
        Public Sub New(ByVal iKey As String, ByVal iStrategyID As String)
            MyBase.New(iKey, iStrategyID)
        End Sub
        Private ActivityTimeStamp As Date = Now
        Private TimeOutTimeStamp As Date = Now
        Public Sub TimeStampActivityStart()
            ActivityTimeStamp = Now
        End Sub

        Public Sub TimeStampRequest()
            TimeOutTimeStamp = Now
        End Sub

        Public Function IsTimedOut() As Boolean
            Return Now.Subtract(TimeOutTimeStamp).TotalMinutes > Me.TimeOutAfterNoRequest.TotalMinutes
        End Function

        Public Sub SleepIfNeed()
            ' Sleeps for the rest of the interval: with a 1000 ms frequency and 300 ms since
            ' TimeStampActivityStart, it sleeps 700 ms. The default zero frequency never sleeps.
            Dim ms = Now.Subtract(ActivityTimeStamp).TotalMilliseconds
            If ms < Me.ProcessFrequency.TotalMilliseconds Then
                System.Threading.Thread.Sleep(New TimeSpan(0, 0, 0, 0, CInt(Me.ProcessFrequency.TotalMilliseconds - ms)))
            End If
        End Sub
        Public IsCancelled As Boolean
    End Class
End Namespace
