' Returns a list of string key/value pairs for a given property name.
Namespace Interfaces
    Public Interface ICreateCustomDataFormList


        Function GetCustomDataFormList(ByVal PropertyName As String) As List(Of System.Collections.Generic.KeyValuePair(Of String, String))
    End Interface
End Namespace
