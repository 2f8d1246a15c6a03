Imports System.Collections.Concurrent
Imports garleDor.Addin

Namespace Interfaces
    ''' <summary>
    ''' Sent every Calculation Interval to container
    ''' </summary>
    Public Interface IRequestContinuousAnalysis(Of I, s)
        ''' <summary>
        ''' Input arrives as a ConcurrentDictionary keyed by string, which allows concurrent reads
        ''' and writes.
        ''' </summary>
        Sub ProcessTask(ByVal Input As ConcurrentDictionary(Of String, InputBase))


        ReadOnly Property State() As s
    End Interface
End Namespace
