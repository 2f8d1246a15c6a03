Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Dynamic
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Interfaces

Namespace Data
    ''' <summary>
    ''' This class is used to contain RuntimeSetting, you access via Setting.YourName, if you place something other than
    ''' A double, string, int32 datetime, it assumes it ought be a savable object capable of reloading from XML node
    ''' </summary>
    <Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
    <Bindable(True)> _
    Public NotInheritable Class GenericSettingsBindingSource
        Inherits DynamicObject
        Implements IGetValueByName

        ''' <summary>
        ''' The constructor replaces this with the caller's dictionary, so settings written here
        ''' change the caller's dictionary too.
        ''' </summary>
        Dim dictionary As New Dictionary(Of String, String)
        Public Sub New(e As Dictionary(Of String, String))
            dictionary = e
        End Sub
        Public Property AlternateDataBindingSource As Object
        ReadOnly Property Count As Integer
            Get
                Return dictionary.Count
            End Get

        End Property
        Public Overrides Function TryGetMember(ByVal binder As System.Dynamic.GetMemberBinder, _
                                               ByRef result As Object) As Boolean

            ' Every value comes back as a String, whatever type was assigned; an unknown name
            ' returns False.
            Return dictionary.TryGetValue(binder.Name, result)
        End Function
        ''' <summary>
        ''' Always succeeds: an existing name is overwritten and a new one is added. Assigning
        ''' Nothing throws on ToString.
        ''' </summary>
        Public Overrides Function TrySetMember(binder As SetMemberBinder, value As Object) As Boolean
            If TypeOf value Is SuperBaseAbstract Then
                dictionary(binder.Name) = CType(value, SuperBaseAbstract).Save.ToString
            Else
                dictionary(binder.Name) = value.ToString
            End If
            Return True
        End Function
        Public Function GetValueByName(MemberName As String) As Object Implements IGetValueByName.GetValueByName
            ' Unlike member access, an unknown name throws KeyNotFoundException here.
            Return dictionary(MemberName)
        End Function
    End Class


End Namespace
