' Contract for expanding one reflected property into several PropertyInfoShell entries.
Namespace Interfaces
Public Interface IDataFormGenerateMulitpleProperties
    Function GenerateMulitpleProperties(p As Reflection.PropertyInfo) As List(Of Data.PropertyInfoShell)
End Interface
End Namespace
