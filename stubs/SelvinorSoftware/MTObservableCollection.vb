' Stand-in for the SelvinorSoftware collections package, which is not to be had here: only the
' MTObservableCollection that the library inherits and holds, compiled into the library.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Threading

Namespace Global.SelvinorSoftware.Collections.Advanced

    ''' <summary>
    ''' An ObservableCollection that may be changed from any thread: CollectionChanged is raised on
    ''' the synchronization context (UI thread) the collection was created on, when there was one.
    ''' </summary>
    <Serializable>
    Public Class MTObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        <NonSerialized>
        Private ReadOnly _Context As SynchronizationContext = SynchronizationContext.Current

        Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
            If _Context Is Nothing OrElse _Context Is SynchronizationContext.Current Then
                MyBase.OnCollectionChanged(e)
            Else
                _Context.Send(Sub(s) RaiseCollectionChanged(e), Nothing)
            End If
        End Sub

        Private Sub RaiseCollectionChanged(e As NotifyCollectionChangedEventArgs)
            MyBase.OnCollectionChanged(e)
        End Sub
    End Class
End Namespace
