Imports System.Collections.Concurrent
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports SelvinorSoftware.Collections.Advanced
Namespace Data.Collections
''' <summary>
''' A concurrent list with the ability to mainting unique values and put constraings on iteration.
''' </summary>
Public Class ConcurrentListWithContraints(Of T)
    Inherits ConcurrentQueue(Of T)

    ''' <summary>
    ''' A constraint left as Nothing imposes no restriction. Add and Remove only shadow the base, so
    ''' Enqueue and TryDequeue stay public and skip both constraints.
    ''' </summary>
    Public Property AddContraint As Func(Of T, Boolean)
    Public Property RemoveContraint As Func(Of T, Boolean)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Accepts an addition constraint.
    ''' </summary>
    Public Sub New(iAddContraint As Func(Of T, Boolean))
        Me.AddContraint = iAddContraint
    End Sub
    ''' <summary>
    ''' Accepts an add and removal contraint.
    ''' </summary>
    Public Sub New(iAddContraint As Func(Of T, Boolean), iRemoveContraint As Func(Of T, Boolean))
        Me.RemoveContraint = iRemoveContraint
        Me.AddContraint = iAddContraint
    End Sub
    ''' <summary>
    ''' Accepts an item and removes from the queue if permitted.
    ''' </summary>
    Public Shadows Function Remove(e As T) As Boolean
        Try
            If RemoveContraint Is Nothing Then
                If Me.Contains(e) Then
                    RemoveItem(e)
                End If
            Else
                ' AndAlso short-circuits, so RemoveContraint only runs for items that Contains
                ' finds.
                If Me.Contains(e) AndAlso RemoveContraint.Invoke(e) Then
                    RemoveItem(e)
                End If
            End If
            ' True only means no exception occurred; an absent or refused item still returns True.
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Takes every item out and puts back all but the first one equal to e, in their order.
    ''' </summary>
    Private Sub RemoveItem(e As T)
        Dim iItems As New List(Of T)
        Dim iItem As T
        While TryDequeue(iItem)
            iItems.Add(iItem)
        End While
        iItems.Remove(e)
        For Each iItem In iItems
            Enqueue(iItem)
        Next
    End Sub
    ''' <summary>
    ''' Takes the defined entry and adds to the queue based on contraint definitions. 
    ''' </summary>
    Public Shadows Function Add(e As T) As Boolean
        ' Returns False only when AddContraint or Enqueue throws; an item the constraint rejects
        ' still returns True.
        Try
            If AddContraint Is Nothing Then
                Enqueue(e)
            Else
                If AddContraint.Invoke(e) Then
                    Enqueue(e)
                End If
            End If


            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
''' <summary>
''' Provides base abstract implementation of containment items for ownership and shared use.
''' </summary>
Public Class OwnershipCrendentialKey
    Public Property Key As String
    Public Sub New(iKey As String)
        Me.Key = iKey
    End Sub
    Public Sub New()

    End Sub
    Public Function IsOwner(e As OwnershipCrendentialKey) As Boolean
        ' Throws if e is Nothing.
        Return (e.Key = Me.Key)
    End Function
End Class
''' <summary>
''' Provides more structure around inseritng and verifying unqiue ownership for data abstraction.
''' </summary>
Public Class OwnershipCrendential(Of D)
    Inherits OwnershipCrendentialKey
    Public Property Data As D
    Public Sub New(ByVal Key As String, iData As D)
        Me.Key = Key
        Me.Data = iData
    End Sub
End Class
''' <summary>
''' Provides a structure dictionary that can impose unique key restrictions.
''' </summary>
Public Class OwnershipbasedDictionary(Of O)
    Private _Dictionary As Generic.Dictionary(Of String, OwnershipCrendential(Of O))

    Public Sub New()
        _Dictionary = New Generic.Dictionary(Of String, OwnershipCrendential(Of O))
    End Sub
    ''' <summary>
    ''' Removes value at associated key but doesn't check for unique owner.
    ''' </summary>
    Public Sub Remove(ByVal key As String, e As String)
        Remove(key, New OwnershipCrendentialKey(e))
    End Sub
    ''' <summary>
    ''' Removes the element associated with the target key.
    ''' </summary>
    Public Sub Remove(ByVal Key As String, e As OwnershipCrendentialKey)
        Try
            ' Removing an absent combination does nothing.
            If ContainsKey(Key, e) Then
                _Dictionary.Remove(Me.GetCompositeKey(Key, e.Key))
            End If


        Catch ex As Exception

        End Try

    End Sub
    Public Sub ClearBy(ByVal key As String, e As String)

    End Sub
    Public Sub ClearBy(ByVal key As String, e As OwnershipCrendentialKey)

    End Sub
    ''' <summary>
    ''' Attempts to add with unique constraints. 
    ''' </summary>
    Public Function Add(ByVal key As String, e As OwnershipCrendential(Of O)) As Boolean

        Try
            ' Dictionary.Add throws on an existing composite key, so an entry is never replaced
            ' and False is returned; a Nothing e also returns False.
            _Dictionary.Add(GetCompositeKey(key, e.Key), e)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    Private Function GetCompositeKey(key As String, owner As OwnershipCrendentialKey) As String
        Return GetCompositeKey(key, owner.Key)
    End Function
    Private Function GetCompositeKey(key As String, owner As String) As String
        ' The key's length leads, so key "ord" with owner "A1" is stored under "3:ordA1" and key
        ' "or" with owner "dA1" under "2:ordA1".
        Return Len(key) & ":" & key & owner
    End Function
    ''' <summary>
    ''' Returns true if the key combination returns an element.
    ''' </summary>
    Public Function ContainsKey(ByVal key As String, e As String) As Boolean
        Return ContainsKey(key, New OwnershipCrendentialKey(e))
    End Function
    ''' <summary>
    ''' Determines if the target key exists.
    ''' </summary>
    Public Function ContainsKey(ByVal Key As String, e As OwnershipCrendentialKey) As Boolean
        Return _Dictionary.ContainsKey(GetCompositeKey(Key, e))
    End Function
    Public Default ReadOnly Property Item(ByVal key As String, e As String) As O
        Get
            Return Item(key, New OwnershipCrendentialKey(e))
        End Get
    End Property
    ''' <summary>
    ''' Retrieves the element with the key if the a unique owner and the element both exist.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal key As String, e As OwnershipCrendentialKey) As O
        Get
            If ContainsKey(key, e) Then
                ' An absent combination returns Nothing, which for a value type O is its default
                ' and cannot be told from a stored default.
                Return _Dictionary.Item(GetCompositeKey(key, e)).Data
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class
''' <summary>
''' Simple dictionary used to provide an extended structure of ordering through concurrent operations.
''' </summary>
Public Class SimpleConcurrentDictionary(Of TKey, TValue)
    Inherits ConcurrentDictionary(Of TKey, TValue)

    Public Sub New()

    End Sub

    Public Overloads Sub Add(Key As TKey, Value As TValue)
        ' Any exception, such as the one for a Nothing key, is swallowed.
        Try
            ' Existing keys are replaced through TryUpdate, which succeeds only if the value still
            ' equals the one just read, and new keys go through TryAdd; a failed attempt is
            ' dropped without notice.
            If MyBase.ContainsKey(Key) Then
                Dim oValue As TValue
                MyBase.TryGetValue(Key, oValue)
                Me.TryUpdate(Key, Value, oValue)
            Else
                Me.TryAdd(Key, Value)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Overloads Sub Remove(Key As TKey)
        Try
            Dim oValue As TValue
            Me.TryGetValue(Key, oValue)
            ' Does nothing for a missing key.
            Me.TryRemove(Key, oValue)
        Catch ex As Exception

        End Try
    End Sub

End Class
''' <summary>
''' Provides a queue with limited attributes and constraints.
''' </summary>
Public Class LimitedConcurrentQueue(Of T)
    Inherits ConcurrentQueue(Of T)
    Private _QueueLimit As Integer
    Public Frequency As New TimeSpan
    Private LastRequest As DateTime
    Private LastUpdate As DateTime

    Public Sub New(theQueueLimit As Integer)
        QueueLimit = theQueueLimit
    End Sub
    Public Sub New(theQueueLimit As Integer, thePurgeTimeOut As TimeSpan)
        QueueLimit = theQueueLimit
        PurgeTimeOut = thePurgeTimeOut
    End Sub
    Public Sub New()

    End Sub

    Public Property QueueLimit() As Integer
        Get
            Return _QueueLimit
        End Get
        Set(ByVal value As Integer)
            _QueueLimit = value
        End Set
    End Property

    Public Overloads Sub AddAndPrune(ByVal Item As T)
        MyBase.Enqueue(Item)

        Prune()

        LastUpdate = Now

    End Sub

    ''' <summary>
    ''' Enqueues without pruning, so Count can exceed QueueLimit until Prune or AddAndPrune runs.
    ''' </summary>
    Sub Add(ByVal Item As T)
        MyBase.Enqueue(Item)
        LastUpdate = Now
    End Sub

    Public Sub Prune()

        If QueueIsAtLimit() Then
            ' Drops the oldest entries first: with a limit of 3 and 5 queued items, two are
            ' dequeued.
            Do Until Count <= QueueLimit
                RemoveFirst()
            Loop
        End If

    End Sub

    Public Function QueueIsAtLimit() As Boolean

        ' A limit of zero or less means unlimited, and the strict comparison lets the queue sit
        ' exactly at the limit.
        Return (QueueLimit > 0) AndAlso (Count > QueueLimit)

    End Function

    Public Sub RemoveFirst()
        Try
            ' On an empty queue First throws and the exception is swallowed, so nothing is
            ' removed.
            Dim iCurrent As T = Me.First

            Me.TryDequeue(iCurrent)
        Catch ex As Exception

        End Try


    End Sub

    Public Sub TimeStampRequest()

        LastRequest = Now

    End Sub

    Public Function IsTimedOut(t As TimeSpan) As Boolean

        ' A zero span, which is also what Nothing gives a TimeSpan, disables the timeout and
        ' returns False.
        If t <> Nothing AndAlso t.Ticks <> 0 Then
            ' LastRequest stays at DateTime.MinValue until TimeStampRequest runs, so any non-zero
            ' timeout reports True before the first stamp. With a 30-second timeout and a stamp 31
            ' seconds ago, this returns True.
            If Now.Subtract(LastRequest).TotalMilliseconds > t.TotalMilliseconds Then
                Return True
            End If
        End If
        Return False

    End Function
    Public Function IsTimedOut() As Boolean

        Return IsTimedOut(PurgeTimeOut)

    End Function
    Public Property PurgeTimeOut As New TimeSpan
    Public Sub SetMaxPurgeTimeOut(e As TimeSpan)

        ' Only ever lengthens the timeout, so lowering it means setting PurgeTimeOut directly.
        PurgeTimeOut = If(e.TotalMilliseconds > PurgeTimeOut.TotalMilliseconds, e, PurgeTimeOut)

    End Sub
    Public Sub SetMaxQueueLimit(e As Integer)

        ' Only raises the limit: with a limit of 100, passing 50 keeps 100.
        QueueLimit = If(e > QueueLimit, e, QueueLimit)

    End Sub
    Public Function FrequencyIsValid() As Boolean

        ' LastUpdate starts at DateTime.MinValue, so this is True before anything is added.
        Return Now.Subtract(LastUpdate).TotalMilliseconds > Frequency.TotalMilliseconds

    End Function
    Public Sub SetFrequency(e As TimeSpan)
        Me.Frequency = If(e.TotalMilliseconds > Frequency.TotalMilliseconds, e, Frequency)
    End Sub
End Class
''' <summary>
''' Provides a collection focused construct explicitly designed to work with the 
''' garleDor components relationally due to managed constraints of event problems.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)>
Public Class GSObservableCollection
    Inherits GSObservableCollection(Of BaseAbstract)

    ''' <summary>
    ''' Fixes T to BaseAbstract, giving COM a non-generic type to create.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class GSObservableCollection(Of T As BaseAbstract)
    Inherits MTObservableCollection(Of T)
    Implements IDisposable
    Implements System.Windows.IWeakEventListener

    Private _Adding As Boolean
    Private _Looping As Boolean
    Private _Removing As Boolean
    Private _ItemsAdding As System.Collections.Concurrent.ConcurrentQueue(Of T)
    Private ItemsInQuue As Boolean
    Private CommittingChanges As Boolean
    Public Event CollectionChangedEndUpdate(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
    Private ItemMarkedForRemoval As Boolean

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Indicates if currently in the act of inserting new items.
    ''' Note: Removing many elements will result in a instance which
    ''' returns false for IsBusy(). It is intended to represent if new additions should
    ''' add immediately or get added at a later time to prevent disruption of UI or other
    ''' dispatch oriented services.
    ''' </summary>
    Public Function IsBusy() As Boolean
        Return _Adding OrElse _Looping OrElse _Removing
    End Function
    ''' <summary>
    ''' Represents a concurrent queue that holds adding until the system is ready to absorb
    ''' the incoming additions. This is done to help manage the UI components and not disrupt
    ''' them while in the process of enumerating, looping, removing etc..
    ''' </summary>
    Private Property ItemsAdding As System.Collections.Concurrent.ConcurrentQueue(Of T)
        Get
            If _ItemsAdding Is Nothing Then
                ' Only the first of two threads creating it at once stores its queue.
                Threading.Interlocked.CompareExchange(_ItemsAdding, New System.Collections.Concurrent.ConcurrentQueue(Of T), Nothing)
            End If
            Return _ItemsAdding
        End Get
        Set(value As System.Collections.Concurrent.ConcurrentQueue(Of T))
            _ItemsAdding = value
        End Set
    End Property
    ''' <summary>
    ''' Notifies the system that a change event has occured and forces the system to take any addition to the
    ''' intenral add queue. 
    ''' </summary>
    Public Overloads Sub CommitChanges()
        ' Guards against re-entry, so a commit started from a handler during this one returns at
        ' once.
        If CommittingChanges = False Then
            CommittingChanges = True

            Dim iHasChange As Boolean = False
            ' Marked removals run before queued additions are drained.
            If ItemMarkedForRemoval Then
                iHasChange = True
                RemoveAllMarkedForRemoval()
            End If

            ' Reads the field instead of ItemsAdding so a commit does not create an empty queue.
            If _ItemsAdding IsNot Nothing Then
                If _ItemsAdding.Count > 0 Then
                    Dim iNextObject As T = Nothing
                    ' Draining stops once the collection is disposed, leaving the remaining items
                    ' queued.
                    While _ItemsAdding.Count <> 0 AndAlso disposedValue = False
                        Try
                            If _ItemsAdding.TryDequeue(iNextObject) Then
                                AddToCollection(iNextObject)
                            End If

                        Catch ex As Exception

                        End Try

                    End While
                    iHasChange = True
                End If
            End If
            ' Raises CollectionChangedEndUpdate once per commit, and only when something was
            ' removed or added.
            If iHasChange Then
                NotifyEndUpdate()
            End If
            CommittingChanges = False
        End If
    End Sub
    ''' <summary>
    ''' Internal logic constraint on how to process removal neighting large bulk removals for single and small batch removals.
    ''' </summary>
    Public Sub RemoveAllMarkedForRemoval()
        Try
            Try

                ' ToList takes a snapshot so removing does not change the sequence being
                ' enumerated. Each removal raises CollectionChanged.
                For Each iItem In Items.Where(Function(e) e IsNot Nothing AndAlso e.MarkedForRemoval).ToList
                    MyBase.Remove(iItem)
                Next
                ItemMarkedForRemoval = False
            Catch
                ' The flag is recomputed from what is left so the next commit retries the
                ' remaining marked items.
                ItemMarkedForRemoval = Items.Any(Function(e) e.MarkedForRemoval)
            End Try


        Catch

        End Try

    End Sub
    Public Shadows Sub Add(O As T)
        ' While adding, looping or removing, new items wait in ItemsAdding and enter the
        ' collection at the next commit.
        If IsBusy() Then
            ItemsAdding.Enqueue(O)
        Else
            ' Set during the add so an Add made from a change handler is queued instead of nested.
            _Adding = True
            Try
                AddToCollection(O)
            Catch
            End Try
            _Adding = False
            CommitChanges()
        End If

    End Sub
    ''' <summary>
    ''' Internal call which used to invoke the dispatch management context.
    ''' </summary>
    Private Shadows Sub AddToCollection(A As T)
        MyBase.Add(A)
    End Sub

    Public Shadows Sub RemoveAt(e As Integer)
        Try
            MyBase.RemoveAt(e)
        Catch
            Return
        End Try


    End Sub

    Public Shadows Sub Remove(e As T)
        If IsBusy() Then
            ' While busy the item is only marked and leaves the collection at the next commit.
            e.MarkForRemoval()
            ItemMarkedForRemoval = True
            Return
        End If
        _Removing = True
        Try
            MyBase.Remove(e)
        Catch
            ' A failed removal falls back to marking, so RemoveAllMarkedForRemoval tries again at
            ' the next commit.
            e.MarkForRemoval()
            ItemMarkedForRemoval = True
        End Try
        _Removing = False
        CommitChanges()
    End Sub
    Public Sub NotifyEndUpdate()
        Try
            ' Only signals that a batch ended; the changed item is an empty string and the index
            ' is -1, so handlers should not read them.
            RaiseEvent CollectionChangedEndUpdate(Me, New Specialized.NotifyCollectionChangedEventArgs(Specialized.NotifyCollectionChangedAction.Add, "", -1))
        Catch

        End Try
    End Sub
    Private LoopCount As Integer
    ''' <summary>
    ''' Uses a loop count so that nested calls preserve the looping state.
    ''' </summary>
    Public Sub LoopingStart()
        _Looping = True
        LoopCount += 1
    End Sub
    Public Sub LoopingEnd()
        ' Each call undoes one LoopingStart: after two starts and one end the collection is still
        ' busy. The clamp keeps an extra end from driving the count negative.
        LoopCount -= 1
        If LoopCount < 0 Then
            LoopCount = 0
        End If
        ' Queued changes are committed only when the outermost loop ends.
        If LoopCount = 0 Then
            _Looping = False
            CommitChanges()
        End If
    End Sub


    Public Sub LoopingReset()
        ' Clears looping whatever the nesting depth and commits at once.
        LoopCount = 0
        _Looping = False
        CommitChanges()
    End Sub
#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Once set, CommitChanges stops draining queued additions.
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Weak event lister to remove any dangling ends or lambdas identified in the management processing and handling.
    ''' </summary>
    Public Function ReceiveWeakEvent(managerType As Type, sender As Object, e As EventArgs) As Boolean Implements System.Windows.IWeakEventListener.ReceiveWeakEvent
        ' Accepts every weak event without acting on it.
        Return True

    End Function

End Class
End Namespace
