Namespace Interfaces
    ''' <summary>
    ''' An object whose SerializeComplexObject properties are saved and loaded as child elements.
    ''' </summary>
    Public Interface ISupportSerializationForComplexObjects
    End Interface
End Namespace
