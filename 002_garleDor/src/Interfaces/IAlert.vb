' Alert details on top of ITimeSensitive: source ID, title, mail priority, expiry date and account
' ID.
Namespace Interfaces
Public Interface IAlert
    Inherits ITimeSensitive

    Property AlertSourceID As String
    Property AlertTitle As String
    Property AlertPriority As System.Net.Mail.MailPriority
    Property Expires As Date
    Property AccountID As String
End Interface

End Namespace
