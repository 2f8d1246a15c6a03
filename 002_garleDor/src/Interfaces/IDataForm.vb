' Holds an untyped data item and raises DataChanged, passing the sender.
Namespace Interfaces
    Public Interface IDataForm
        Property DataFormItem As Object
        Event DataChanged(ByVal sender As Object)

    End Interface
End Namespace
