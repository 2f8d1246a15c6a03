' Exposes read-only account lookups over WCF and COM: all accounts, the practice or live subsets,
' account groups, and per-account balance and intraday detail. Single-account calls take the
' account ID as a string, and every member is a WCF operation.
Imports System.ServiceModel
Imports garleDor.Abstracts

Namespace Interfaces
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInAccountApplicationInterface
    <OperationContract()>
    Function GetAccounts() As List(Of Account)

    <OperationContract()>
    Function GetAccount(ByVal AccountID As String) As Account

    <OperationContract()>
    Function GetPracticeAccounts() As List(Of Account)

    <OperationContract()>
    Function GetLiveAccounts() As List(Of Account)

    <OperationContract()>
    Function GetGroupAccounts() As List(Of AccountGroup)

    <OperationContract()>
    Function GetAccountBalance(ByVal AccountID As String) As AccountBalance

    <OperationContract()>
    Function GetIntradayDetail(ByVal AccountID As String) As IntradayDetails

End Interface

End Namespace
