' Exposes a read-write string key named Output_Value_Key.
Namespace Interfaces
    Public Interface IPropertyExtensionOutputValueInputType
        Property Output_Value_Key As String
    End Interface
End Namespace
