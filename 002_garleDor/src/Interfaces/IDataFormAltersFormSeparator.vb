Imports System.Reflection
Imports garleDor.Attributes

Namespace Interfaces
    ''' <summary>
    ''' If a property of a addin is used as a Enumerated Source which Altered the Form Separator then this attribute is defined to alter the form separator
    ''' </summary>
    Public Interface IDataFormAltersFormSeparator
        ''' <summary>
        ''' Receives the property together with its FormSeparatorAttribute, so the implementer can
        ''' change that separator.
        ''' </summary>
        Sub ProcessAltersFormSeparator(ByVal p As PropertyInfo, ByVal s As FormSeparatorAttribute)
    End Interface


End Namespace
