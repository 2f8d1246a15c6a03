' Holds the account identity that derived records share: an account ID, which raises change
' notification when it changes, and a broker ID, which does not. The BaseAbstract hooks for
' filtering, validity and equality all work on these two values. Practice accounts are recognised
' by an ID that starts with four zeros, and the shared helpers build zero-padded eight-character
' IDs of that form.
Imports System.ComponentModel.DataAnnotations
Imports garleDor.Tools

Namespace Abstracts
<SerializableAttribute()>
    <System.Runtime.InteropServices.ComVisible(True)>
    <ComponentModel.Bindable(False)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public Class AccountBase
        Inherits AccountSuperBase
        ''' <summary>
        ''' Copies only the account and broker IDs from the given Account and leaves every other
        ''' member unchanged.
        ''' </summary>
        Public Overridable Sub AlignAccountInfo(ByVal a As Account)
            accountID = a.accountID
            BrokerID = a.BrokerID
        End Sub
#Region "AccountBase"
        Sub New()
        End Sub
        Sub New(ByVal a As Account)
            accountID = a.accountID
            BrokerID = a.BrokerID
        End Sub
        Private _BrokerID As String
        Property BrokerID As String
            Get
                Return _BrokerID
            End Get
            Set(value As String)
                _BrokerID = value
            End Set
        End Property
        Function GetPracticeAccountID() As String
            Return GetPracticeAccountIDShared()
        End Function
        Shared Function GetPracticeAccountIDShared() As String
            Return GetPracticeAccountIDShared(0)
        End Function
        ''' <summary>
        ''' Left-pads the number's text with zeros to eight characters, so 42 gives "00000042". Text
        ''' longer than eight characters makes the pad count negative, and the String constructor
        ''' then throws ArgumentOutOfRangeException.
        ''' </summary>
        Shared Function GetPracticeAccountIDShared(ByVal IDbase As Integer) As String
            Dim f As String = IDbase.ToString
            If f = Nothing Then f = "0"
            Return New String("0"c, 8 - f.Length) + f

        End Function
        Function IsPracticeAccount() As Boolean
            Return IsPracticeAccount(accountID)
        End Function
        ''' <summary>
        ''' In VB, comparing a string with Nothing treats null and empty alike, so both return
        ''' False. A padded ID built from a base below 10000 returns True.
        ''' </summary>
        Shared Function IsPracticeAccount(ByVal acct As String) As Boolean
            Return acct <> Nothing AndAlso acct.StartsWith("0000")
        End Function
        ''' <summary>
        ''' The non-empty default lets a new instance pass IsValid before any real ID is assigned.
        ''' </summary>
        Private _accountID As String = "XXXXXXXX"
        <Display(Name:="Account ID", Description:="The account number assigned to the user.")> _
        Property accountID As String
            Get
                Return _accountID
            End Get
            Set(value As String)
                If _accountID <> value Then
                    _accountID = value
                    NotifyChange("accountID")
                End If
            End Set
        End Property
#End Region
#Region "BaseAbstract"
        ''' <summary>
        ''' An item whose accountID is null or empty passes every account filter. The cast throws
        ''' InvalidCastException if e is not an AccountBase.
        ''' </summary>
        Public Overrides Function FilterByAccount(ByVal e As BaseAbstract) As Boolean
            Return (CommonShared.StringEquals(DirectCast(e, AccountBase).accountID, _accountID)) OrElse
                DirectCast(e, AccountBase).accountID = Nothing
        End Function
        Public Overrides Function IsValid() As Boolean
            Return accountID <> Nothing
        End Function

        ''' <summary>
        ''' Both the account ID and the broker ID must match.
        ''' </summary>
        Public Overrides Function IsTheSame(ByVal q As BaseAbstract) As Boolean
            Return CommonShared.StringEquals(accountID, DirectCast(q, AccountBase).accountID) AndAlso CommonShared.StringEquals(BrokerID, DirectCast(q, AccountBase).BrokerID)
        End Function

#End Region
    End Class
End Namespace
