' Holds two account helpers: a filter that shows or hides accounts by trading context through
' three public flags, and an equality comparer that treats accounts with the same broker as
' duplicates.
Imports System.Runtime.InteropServices

Namespace Abstracts
#Region "Request"

<ComVisible(True)> _
<Serializable()> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AccountListFilter
    ''' <summary>
    ''' All three flags start False, so the filter hides every account until one is set; a context
    ''' value outside the enum is hidden too.
    ''' </summary>
    Public Function Filter(q As Account) As Boolean
        Select Case q.TradingContextType
            Case AccountSuperBase.EnumTradingContextType.[Group]
                Return ShowGroupAccounts
            Case AccountSuperBase.EnumTradingContextType.Live
                Return ShowLiveAccounts
            Case AccountSuperBase.EnumTradingContextType.Practice
                Return ShowPracticeAccounts
            Case Else
                Return False
        End Select
    End Function

    Public ShowPracticeAccounts As Boolean
    Public ShowLiveAccounts As Boolean
    Public ShowGroupAccounts As Boolean

End Class

#End Region

Public Class AccountGroupDistinctbYBrokerComparer
    Implements System.Collections.Generic.IEqualityComparer(Of Account)

    ''' <summary>
    ''' Ignores accountID, so Distinct with this comparer keeps one account per broker.
    ''' </summary>
    Public Overloads Function Equals(x As Account, y As Account) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of Account).Equals
        Return x.BrokerID = y.BrokerID
    End Function

    Public Overloads Function GetHashCode(obj As Account) As Integer Implements Global.System.Collections.Generic.IEqualityComparer(Of Account).GetHashCode
        Return obj.BrokerID
    End Function
End Class

End Namespace
