Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports garleDor.Arguments
Imports garleDor.Interfaces
Imports garleDor.Response

Namespace Addin

''' <summary>
''' Facade of the host's messaging (reports, e-mail): every call is forwarded to Master.Applications.Messaging.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInMessagingApplication
    Inherits AddInBaseApplication
    Implements IAddInMessagingInterface

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' Resolves the host's messaging object on every call instead of caching it, so each forward
    ''' uses whatever Master.Applications.Messaging holds at that moment. CType throws
    ''' InvalidCastException if that object does not implement IAddInMessagingInterface, and a
    ''' Nothing value makes the forwarding call fail with NullReferenceException.
    ''' </summary>
    Private Function MessagingInterface() As IAddInMessagingInterface
        Return CType(Master.Applications.Messaging, IAddInMessagingInterface)
    End Function

    Public Function SendSimpleTradingReport(ByVal e As TradingReportRequest) As BasicResponse Implements IAddInMessagingInterface.SendSimpleTradingReport
        Return MessagingInterface.SendSimpleTradingReport(e)
    End Function

    Public Function SendReport(ByVal e As DataReportArgument) As BasicResponse Implements IAddInMessagingInterface.SendReport
        Return MessagingInterface.SendReport(e)
    End Function

    ''' <summary>
    ''' The MailMessage is passed through unchanged, and nothing here catches exceptions, so a
    ''' failure in the host reaches the caller directly.
    ''' </summary>
    Public Function SendEmail(ByVal e As MailMessage) As BasicResponse Implements IAddInMessagingInterface.SendEmail
        Return MessagingInterface.SendEmail(e)
    End Function

End Class
End Namespace
