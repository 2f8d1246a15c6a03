Imports System.Reflection

Namespace Interfaces
    ''' <summary>
    ''' IsValid is ByRef; handlers set it to accept or reject the proposed value.
    ''' </summary>
    Public Interface IValidateBindingValueChange
        ''' <summary>
        ''' Request Addin validation of proposed value to change to in the context of the binding, relevant for GridViews. This is
        ''' because the Addin class does not permit direct value change (for instance the value For GridView date column edit)
        ''' </summary>
        Event OnIValidateBindingValueChange(O As Object, P As PropertyInfo, ByRef IsValid As Boolean)

    End Interface
End Namespace
