Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Interfaces

Namespace Addin

''' <summary>
''' Facade of the host's account application: every call is forwarded to Master.Applications.Account.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInAccountApplication
    Inherits AddInBaseApplication
    Implements IAddInAccountApplicationInterface

    ''' <summary>
    ''' Exposes the host's account queries to add-ins, passing each argument through and returning
    ''' the host's answer unchanged. AccountInterface recasts Master.Applications.Account on every
    ''' call, so a master set later by ConnectService is used at once. The parameterless constructor
    ''' leaves Master as Nothing, so an instance built that way must be connected before its first
    ''' query.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    Private Function AccountInterface() As IAddInAccountApplicationInterface
        ' A host account application that does not implement IAddInAccountApplicationInterface
        ' makes this throw InvalidCastException at the first query, not at construction.
        Return CType(Master.Applications.Account, IAddInAccountApplicationInterface)
    End Function

    Public Function GetAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetAccounts
        Return AccountInterface.GetAccounts()
    End Function

    ''' <summary>
    ''' AccountID goes to the host unchanged, so what an unknown ID returns is decided there.
    ''' </summary>
    Public Function GetAccount(ByVal AccountID As String) As Account Implements IAddInAccountApplicationInterface.GetAccount
        Return AccountInterface.GetAccount(AccountID)
    End Function

    Public Function GetPracticeAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetPracticeAccounts
        Return AccountInterface.GetPracticeAccounts()
    End Function

    Public Function GetLiveAccounts() As List(Of Account) Implements IAddInAccountApplicationInterface.GetLiveAccounts
        Return AccountInterface.GetLiveAccounts()
    End Function

    ''' <summary>
    ''' Groups come back as AccountGroup items, not as accounts, and are fetched through the same
    ''' cast as every other query.
    ''' </summary>
    Public Function GetGroupAccounts() As List(Of AccountGroup) Implements IAddInAccountApplicationInterface.GetGroupAccounts
        Return AccountInterface.GetGroupAccounts()
    End Function

    Public Function GetAccountBalance(ByVal AccountID As String) As AccountBalance Implements IAddInAccountApplicationInterface.GetAccountBalance
        Return AccountInterface.GetAccountBalance(AccountID)
    End Function

    Public Function GetIntradayDetail(ByVal AccountID As String) As IntradayDetails Implements IAddInAccountApplicationInterface.GetIntradayDetail
        Return AccountInterface.GetIntradayDetail(AccountID)
    End Function

End Class
End Namespace
