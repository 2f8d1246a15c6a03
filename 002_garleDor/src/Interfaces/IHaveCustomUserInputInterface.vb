Imports garleDor.Abstracts

Namespace Interfaces
    ''' <summary>
    ''' Interface to indicate that Addin has a custom input mechanism than DataForm
    ''' </summary>
    Public Interface IHaveCustomUserInputInterface
        ''' <summary>
        ''' Supplies both the input window and the WindowsSetup used to show it.
        ''' </summary>
        Function GetCustomUserInputInterface() As Addin.AddInCustomInputWindow
        Function GetCustomUserInputWindowSetup() As WindowsSetup
    End Interface
End Namespace
