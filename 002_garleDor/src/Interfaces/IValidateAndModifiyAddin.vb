' Contract that receives an AddinClassInfo and answers it with a Boolean.
Namespace Interfaces
Public Interface IValidateAndModifiyAddin
    Function ValidateAndModifiyAddin(e As Addin.AddinClassInfo) As Boolean
End Interface
End Namespace
