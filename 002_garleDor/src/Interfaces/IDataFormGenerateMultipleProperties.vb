Imports System.Reflection
Imports garleDor.Data

Namespace Interfaces
    ''' <summary>
    ''' Creates multiple PropertyInfoShells for a single property.
    ''' </summary>
    Public Interface IDataFormGenerateMultipleProperties
        ''' <summary>
        ''' Takes one real PropertyInfo and returns a list of PropertyInfoShell entries for it.
        ''' </summary>
        Function GenerateMultipleProperties(p As PropertyInfo) As List(Of PropertyInfoShell)

    End Interface
End Namespace
