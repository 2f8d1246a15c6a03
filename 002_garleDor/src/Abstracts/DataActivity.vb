' Collects key/value data points under a channel name and copies them into a shared concurrent
' dictionary. AddDataPoint adds a point, and a repeated key replaces the earlier value. PublishTo
' then writes every point into the target dictionary, overwriting keys that are already there.
Imports System.Collections.Concurrent

Namespace Abstracts
    ''' <summary>
    ''' Receivers can be addressed by the channel name .
    ''' </summary>
    ''' <remarks>A DataActivity contains one or multipe datapoints</remarks>

    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    <ComponentModel.Bindable(False)>
    Public Class DataActivity

        Property DataPoint As New Dictionary(Of String, String)
        Property ChannelNameID As String

        Sub New(ByVal iChannelNameID As String)
            ChannelNameID = iChannelNameID
        End Sub


        Sub AddDataPoint(ByVal Key As String, ByVal value As String)
            If DataPoint.ContainsKey(Key) Then
                DataPoint(Key) = value
            Else
                DataPoint.Add(Key, value)
            End If

        End Sub
        Sub PublishTo(c As ConcurrentDictionary(Of String, String))

            For Each P In DataPoint
                ' An exception on one point is swallowed, so the remaining points are still
                ' copied.
                Try
                    If c.ContainsKey(P.Key) Then
                        c(P.Key) = P.Value
                    Else
                        c.TryAdd(P.Key, P.Value)
                    End If
                Catch
                End Try
            Next

        End Sub


    End Class

End Namespace
