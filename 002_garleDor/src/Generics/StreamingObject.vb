Imports garleDor.Abstracts


Namespace Generics

''' <summary>
''' Wraps an entity of type T and keeps a name-to-value copy of each property the entity reports as
''' changed, so Save writes only those properties as XML attributes instead of the whole entity.
''' </summary>
<Serializable>
Public Class StreamingObject(Of T As SuperBaseAbstract)
    Inherits SuperBaseAbstract

    ''' <summary>
    ''' Actual Entity
    ''' </summary>
    Public Sub New(e As T)
        ' With this constructor nothing is pre-recorded, so Result stays empty until the entity
        ' raises PropertyChanged.
        _InnerData = e
    End Sub

    ''' <summary>
    ''' When the flag is set, NotifyChange is called for each public property that is both readable
    ''' and writable. Failures, per property or during reflection, are swallowed so construction
    ''' always completes.
    ''' </summary>
    Public Sub New(e As T, InitializeAllPropertiesAsChanged As Boolean)
        _InnerData = e
        If InitializeAllPropertiesAsChanged AndAlso _InnerData IsNot Nothing Then
            Try
                _InnerData.GetType.GetProperties.ToList.ForEach(Sub(ep)
                                                                    If ep.CanWrite AndAlso ep.CanRead Then
                                                                        Try
                                                                            _InnerData.NotifyChange(ep.Name)
                                                                        Catch
                                                                        End Try
                                                                    End If
                                                                End Sub)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clause below subscribe to the entity's PropertyChanged from the
    ''' moment a constructor assigns this field.
    ''' </summary>
    Private WithEvents _InnerData As T
    Public ReadOnly Property Source As T
        Get
            Return _InnerData
        End Get
    End Property

    Private Sub InnerData_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _InnerData.PropertyChanged
        Try
            ' Result is used through IDictionary to get ContainsKey and Add. If another thread
            ' adds the same key between the check and Add, Add throws, and the Catch overwrites
            ' the value instead.
            With CType(Result, IDictionary(Of String, Object))
                If .ContainsKey(e.PropertyName) Then
                    .Item(e.PropertyName) = _InnerData.GetValueByName(e.PropertyName)
                Else
                    Try
                        .Add(e.PropertyName, _InnerData.GetValueByName(e.PropertyName))
                    Catch
                        .Item(e.PropertyName) = _InnerData.GetValueByName(e.PropertyName)
                    End Try
                End If
            End With
        Catch
        End Try
        ' Set even when recording the value failed, because the outer Catch swallows the error.
        Me.DataHasChanged = True
    End Sub
    ''' <summary>
    ''' Holds the latest value per property name, but only for properties that raised
    ''' PropertyChanged. Nothing shown here removes entries.
    ''' </summary>
    Private Result As New Concurrent.ConcurrentDictionary(Of String, Object)
    Public Overrides Function Save() As Xml.Linq.XElement
        Return Me.SaveShallowDirect(Result)
    End Function


    Public Overloads Overrides Function SaveShallow(o As Object) As Xml.Linq.XElement
        ' DirectCast throws InvalidCastException unless o is a ConcurrentDictionary(Of String,
        ' Object).
        Return Me.SaveShallowDirect(DirectCast(o, Concurrent.ConcurrentDictionary(Of String, Object)))
    End Function
    Public Function SaveShallowDirect(ByVal o As Concurrent.ConcurrentDictionary(Of String, Object)) As Xml.Linq.XElement
        Dim RetVal As Xml.Linq.XElement = CreateNewByName(GetXElementName(_InnerData))

        Dim attValue As Object
        Dim currentItem As Object
        For Each m In o
            currentItem = m.Value
            ' Null values and properties that CanReadWrite rejects produce no attribute.
            If currentItem Is Nothing Then Continue For
            If Not (CanReadWrite(_InnerData.GetPropertyInfo(m.Key))) Then Continue For
            Try
                ' Values are made attribute-friendly. Enums become Integer, Color and Pen go
                ' through their helpers, and TimeSpan becomes ticks, for example 1.5 seconds gives
                ' 15000000.
                If currentItem.GetType.IsEnum Then
                    attValue = CInt(currentItem)
                ElseIf currentItem.GetType Is GetType(Windows.Media.Color) Then
                    attValue = Extensions.ColorHelper.Serialize(CType(currentItem, Windows.Media.Color))
                ElseIf currentItem.GetType Is GetType(Windows.Media.Pen) Then
                    attValue = Extensions.PenHelper.Serialize(CType(currentItem, Windows.Media.Pen))
                ElseIf currentItem.GetType Is GetType(TimeSpan) Then
                    attValue = CType(currentItem, TimeSpan).Ticks
                Else
                    attValue = currentItem
                End If
                ' Errors are swallowed per property, so one bad value does not drop the remaining
                ' attributes.
                SaveAttribute(RetVal, m.Key, attValue)
            Catch
            End Try
        Next
        Return RetVal
    End Function

    Public Property DataHasChanged As Boolean

End Class

End Namespace
