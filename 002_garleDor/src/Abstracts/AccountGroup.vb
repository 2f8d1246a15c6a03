' Gathers accounts under a title and a description so they can be shown and stored as one entry,
' marked by the Group trading context. Members live in a list that is created on first use. Save
' appends an Accounts element holding each member's minimal XML after the base data, and Load
' reads that element back into new Account objects. Title, Description and the member count share
' one notification routine, so a change to either text raises notices for all four displayed
' properties.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
    <System.ComponentModel.Bindable(True), Serializable(), ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
    Public Class AccountGroup
        Inherits Account

#Region "Properties"


        ''' <summary>
        ''' Marks the object as a group. New(iTitle) calls it first.
        ''' </summary>
        Public Sub New()
            TradingContextType = EnumTradingContextType.Group
        End Sub

        Public Sub New(iTitle As String)
            Me.New()
            Title = iTitle
        End Sub

        ''' <summary>
        ''' Matches on accountID alone, so an account with the same ID under another broker still
        ''' counts as a member; an empty group returns False.
        ''' </summary>
        Public Function FilterByAccount(e As AccountBase) As Boolean
            Return Accounts.FirstOrDefault(Function(x) e.accountID = x.accountID) IsNot Nothing
        End Function

        Public Overrides Function GetDefaultColumns() As List(Of String)
            Return New List(Of String) From {NameOf(Title), NameOf(Description), NameOf(AccountsInGroup)}
        End Function

        ''' <summary>
        ''' Keyed by the inherited ItemGUID instead of the ID and broker pair that Account uses.
        ''' </summary>
        Public Overrides ReadOnly Property RowID As String
            Get
                Return ItemGUID
            End Get
        End Property

        <Display(Name:="Accounts per Group")>
        Public Property AccountsInGroup As Integer
            Get
                Return Accounts.Count
            End Get

            Set(value As Integer)
                ' Setting ignores the value, because the count always comes from Accounts; it only
                ' refreshes bindings.
                NotifyGlobalChange()
            End Set
        End Property

        <Bindable(False), Display(AutoGenerateField:=False)>
        Public Overrides Property DisplayName As String
            Get
                Return "[ " & Title & " ]"
            End Get
            Set(value As String)
                NotifyChange(NameOf(DisplayName))

            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get

            Set(ByVal value As String)
                ' Returning on an unchanged value avoids raising four notices for nothing.
                If _Title = value Then Return
                _Title = value
                NotifyGlobalChange()
            End Set
        End Property

        ''' <summary>
        ''' Raises a notice for every displayed group property, so any single edit refreshes the
        ''' whole row.
        ''' </summary>
        Public Sub NotifyGlobalChange()
            NotifyChange(NameOf(Title))
            NotifyChange(NameOf(DisplayName))
            NotifyChange(NameOf(AccountsInGroup))
            NotifyChange(NameOf(Description))
        End Sub

        Public Property Description As String
            Get
                Return _Description
            End Get

            Set(value As String)
                If _Description = value Then Return
                _Description = value
                NotifyChange(NameOf(Description))
                NotifyGlobalChange()
            End Set
        End Property

        Public Function HasAccounts() As Boolean
            Return Accounts.Count > 0
        End Function


        Private _Title As String = "New Account Group", _Description As String = ""

        <Bindable(False), Display(AutoGenerateField:=False)>
        Public ReadOnly Property Accounts() As List(Of Account)
            Get
                ' Created on first access so that callers and Load never see Nothing.
                If _Accounts Is Nothing Then
                    _Accounts = New List(Of Account)
                End If
                Return _Accounts
            End Get
        End Property

        Public Overrides Sub Load(e As XElement)
            MyBase.Load(e)
            ' Members are appended to whatever the list already holds, and a failure while reading
            ' one member is swallowed, which keeps those added before it.
            Try
                If e.Element(NameOf(Accounts)) IsNot Nothing Then
                    For Each Current In e.Element(NameOf(Accounts)).Elements
                        Accounts.Add(New Account(Current))
                    Next
                End If

            Catch ex As Exception

            End Try

        End Sub

        Public Overrides Function Save() As XElement
            Dim Q = MyBase.Save
            Dim accountsElement = CreateNewByName(NameOf(Accounts))
            ' Each member is written in minimal form, ID and broker only, so its description and
            ' values are not stored in the group.
            Accounts.ForEach(Sub(a) accountsElement.Add(a.SaveMinimum))
            Q.Add(accountsElement)
            Return Q
        End Function

        Private _Accounts As List(Of Account)

#End Region

    End Class
End Namespace
