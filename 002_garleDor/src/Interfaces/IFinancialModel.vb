Namespace Interfaces
    ''' <summary>
    ''' Marks an add-in as a financial model that a registrant hands to the platform.
    ''' </summary>
    Public Interface IFinancialModel
    End Interface
End Namespace
