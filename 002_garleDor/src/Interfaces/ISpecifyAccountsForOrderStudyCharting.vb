' Returns a single Account, supplied by the implementer through GetSelectAccount.
Imports garleDor.Abstracts

Namespace Interfaces
    Public Interface ISpecifyAccountsForOrderStudyCharting
        Function GetSelectAccount() As Account

    End Interface
End Namespace
