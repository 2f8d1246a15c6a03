Imports garleDor.Data

Namespace Interfaces
    ''' <summary>
    ''' to handle any addin desired rejection of property extension
    ''' </summary>
    Public Interface IHandlePropertyExtensionMapRequestValidation

        ''' <summary>
        ''' Return False to reject the property extension for the given input.
        ''' </summary>
        Function OnPropertyExtensionValidationAdd(p As PropertyMappingReference, i As Addin.InputBase) As Boolean
        Function OnPropertyExtensionValidationRemove(p As PropertyMappingReference, i As Addin.InputBase) As Boolean
    End Interface
End Namespace
