' Request that names an account by account ID and broker ID, filled either from an existing
' Account or from two strings.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports garleDor.Interfaces

Namespace Abstracts
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public Class OrderListRequest
    Inherits AccountBase
    Implements IRequest


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies only the two identifiers; passing Nothing raises a NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal e As Account)
        accountID = e.accountID
        BrokerID = e.BrokerID
    End Sub

    Public Sub New(ByVal account_ID As String, ByVal broker_Id As String)
        accountID = account_ID
        BrokerID = broker_Id
    End Sub

End Class
End Namespace
