' Stand-in for the garleDor trading platform's account application: the practice account and the
' accounts listed in the data folder's accounts.txt (one "accountID,description" a line).
Imports garleDor.Abstracts
Imports garleDor.Interfaces

Public Class AccountApplication
    Implements IAddInAccountApplicationInterface

    Private ReadOnly Platform As Platform

    Public Sub New(p As Platform)
        Platform = p
    End Sub

    ''' <summary>
    ''' The broker that the stand-in's accounts are held at.
    ''' </summary>
    Public Const BrokerID As String = "0"

    Public Function GetAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetAccounts
        Dim accounts As New List(Of Account) From {New Account(AccountBase.GetPracticeAccountIDShared, BrokerID, "Practice")}
        Dim file = Path.Combine(Platform.DataFolder, "accounts.txt")
        If IO.File.Exists(file) Then
            For Each line In IO.File.ReadAllLines(file).Where(Function(l) l.Trim <> "")
                Dim f = line.Split(","c)
                accounts.Add(New Account(f(0).Trim, BrokerID, If(f.Length > 1, f(1).Trim, "")))
            Next
        End If
        Return accounts
    End Function

    ''' <summary>
    ''' Nothing for an unknown account.
    ''' </summary>
    Public Function GetAccount(ByVal AccountID As String) As Account Implements IAddInAccountApplicationInterface.GetAccount
        Return GetAccounts().FirstOrDefault(Function(a) CommonShared.StringEquals(a.accountID, AccountID))
    End Function

    ' What no job of the example calls is not part of this stand-in.

    Public Function GetPracticeAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetPracticeAccounts
        Throw New NotSupportedException()
    End Function

    Public Function GetLiveAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetLiveAccounts
        Throw New NotSupportedException()
    End Function

    Public Function GetGroupAccounts() As List(Of AccountGroup) Implements IAddInAccountApplicationInterface.GetGroupAccounts
        Throw New NotSupportedException()
    End Function

    Public Function GetAccountBalance(ByVal AccountID As String) As AccountBalance Implements IAddInAccountApplicationInterface.GetAccountBalance
        Throw New NotSupportedException()
    End Function

    Public Function GetIntradayDetail(ByVal AccountID As String) As IntradayDetails Implements IAddInAccountApplicationInterface.GetIntradayDetail
        Throw New NotSupportedException()
    End Function

End Class
