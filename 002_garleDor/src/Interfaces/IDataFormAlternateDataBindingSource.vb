Imports System.Reflection

Namespace Interfaces
    Public Interface IDataFormAlternateDataBindingSource
        ''' <summary>
        ''' In the event the DataForm is bound to a class that does not have a 1:1 PropertyInfo:BindingControl this interface can be subscribed
        ''' to by the AlternateDataBindingSource in which case whenever the GRID wants to bind to a property of this AlternateDataBindingSource
        ''' the AlternateDataBindingSource can choose.
        ''' - Completely take control of the GetPropertyInfoForCustomDatabinding (the caller's finally clause will be skipped)
        ''' - Function does not take care of it and calls MyBase.GetPropertyInfoForCustomDatabinding as usual.
        ''' </summary>
        Function GetPropertyInfoForCustomDatabinding(ByVal SourceObject As Object, ByVal PropertyName As String) As PropertyInfo

        ''' <summary>
        ''' Returns the object to bind to for the given PropertyInfo, in place of the form's own
        ''' item.
        ''' </summary>
        Function GetAlternateDataBindingSource(ByVal p As PropertyInfo) As Object


        ''' <summary>
        ''' Values are written by name, since the bound properties need not exist as real members.
        ''' </summary>
        Sub SetPropertyValue(ByVal PropertyName As String, ByVal Value As Object)
    End Interface

End Namespace
