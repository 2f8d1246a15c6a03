' Looks up a value by member name; GenericSettingsBindingSource answers by indexing its
' dictionary.
Namespace Interfaces
    Public Interface IGetValueByName
        Function GetValueByName(MemberName As String) As Object

    End Interface

End Namespace
