' Keeps a list of subscriber ID strings on a data object so it can tell whether anything still
' uses it. The list is created on the first read of Subscribers, and every method goes through
' that property, so none of them sees Nothing. Subscribe adds an ID only once, UnSubscribe reports
' whether it removed one, and SubscriptionsCopyFrom replaces the list with another object's IDs.
Imports System.Runtime.InteropServices

Namespace Abstracts

<Serializable, System.ComponentModel.Bindable(False), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class SubscriptionObject
    Inherits BaseAbstract
    Implements ISubscriptionObject

    Public Enum EnumDataOrigin
        NoneSet

        ''' <summary>
        ''' From Algo Addin.
        ''' </summary>
        Addin
    End Enum
#Region "Properites"
    Public Origin As EnumDataOrigin

    Private _Subscribers As List(Of String)
    <System.ComponentModel.Bindable(False)> _
    <ComponentModel.DataAnnotations.Display(AutoGenerateField:=False)> _
    Public Property IsTempData As Boolean

    <System.ComponentModel.Bindable(False)> _
    <ComponentModel.DataAnnotations.Display(AutoGenerateField:=False)> _
    Public ReadOnly Property Subscribers() As List(Of String) Implements ISubscriptionObject.Subscribers
        Get
            ' The list is created on first use. The list itself is returned, so a caller that
            ' changes it changes this object's subscribers.
            If _Subscribers Is Nothing Then _Subscribers = New List(Of String)
            Return _Subscribers
        End Get
    End Property

#End Region

#Region "Subscriptions"

    ''' <summary>
    ''' Clears the list before copying, so m's IDs replace the current ones instead of being merged
    ''' with them.
    ''' </summary>
    Public Sub SubscriptionsCopyFrom(m As garleDor.Abstracts.SubscriptionObject) Implements ISubscriptionObject.SubscriptionsCopyFrom
        Me.Subscribers.Clear()
        Me.Subscribers.AddRange(m.Subscribers)
    End Sub

    Public Sub ClearSubscriptions()
        Me.Subscribers.Clear()
    End Sub

#Region "Subscribe"
    Public Sub Subscribe(s As garleDor.Interfaces.ISubscribe)
        Subscribe(s.ItemGUID)
    End Sub
    Public Sub Subscribe(s As String) Implements ISubscriptionObject.Subscribe
        ' In VB, comparing a string to Nothing also matches the empty string, so both are ignored;
        ' duplicates are skipped as well.
        If Not s = Nothing AndAlso Not Me.Subscribers.Contains(s) Then Me.Subscribers.Add(s)
    End Sub
#End Region
#Region "UnSubscribe"
    ''' <summary>
    ''' Returns False for an empty ID or one that is not present, and True once the ID is removed.
    ''' </summary>
    Public Function UnSubscribe(s As String) As Boolean Implements ISubscriptionObject.UnSubscribe
        If s = Nothing OrElse Not Me.Subscribers.Contains(s) Then Return False
        Me.Subscribers.Remove(s)
        Return True
    End Function
#End Region

    Public Function HasSubscribers() As Boolean Implements ISubscriptionObject.HasSubscribers
        Return Me.Subscribers.Count > 0
    End Function

    Public Function HasNoSubscribers() As Boolean Implements ISubscriptionObject.HasNoSubscribers
        Return Not Me.HasSubscribers
    End Function

#End Region


End Class

End Namespace
