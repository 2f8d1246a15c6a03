Imports System.Runtime.InteropServices

Namespace Abstracts
    ''' <summary>
    ''' Creates a timestamp for all garleDor event requests, the idea here is to time our code and have broken timeout at a service for example.
    ''' Used if an garleDor event is sent with ID
    ''' If response is not returned within the <b>period</b>, time is up.
    ''' </summary>
    <Serializable(), System.Runtime.InteropServices.ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public NotInheritable Class TimestampedRequest(Of T)
        Public Sub New(ByVal e As T)
            ' Stamped with local time at construction; IsTimedOut measures against the same clock.
            Me.Timestamped = Now
            Data = e

        End Sub
        ''' <summary>
        ''' stores timestmp of when this is raised
        ''' </summary>
        Public Property Timestamped As DateTime
        ''' <summary>
        ''' stores an garleDor Command Data where it's used
        ''' </summary>
        Public Property Data As T

        ''' <summary>
        ''' Returns true if too much time has elapsed since the timestaping of this
        ''' </summary>
        ''' <param name="TimedOutInSeconds">Amount of seconds allowed before it times out</param>
        Public Function IsTimedOut(ByVal TimedOutInSeconds As Integer) As Boolean
            ' Strictly greater: stamped at 10:00:00 with 30 seconds, 10:00:30 is not timed out but
            ' 10:00:30.5 is. A limit of 0 times out once any time passes.
            Return Now.Subtract(Timestamped).TotalSeconds > TimedOutInSeconds
        End Function
    End Class

End Namespace
