Namespace Interfaces
    ''' <summary>
    ''' Used to give Chance to addin to add special handler for events among the binding control itself.
    ''' </summary>
    Public Interface IHandleDataFormControlEvents

        ''' <summary>
        ''' Control is typed Object; match each Add with a Remove to detach the handlers.
        ''' </summary>
        Sub AddDataFormEventHandler(Control As Object)
        Sub RemoveDataFormEventHandler(Control As Object)
    End Interface
End Namespace
