' Input settings for a property-extension add-in, shown in an editor form. The user picks a target
' property by name and chooses a validation behavior. To fill the target choices, the class raises
' OnRequestAddinContext so the host can fill an editor context. It then lists the properties of
' the parent's input object that pass IsValidTargetProperty. Subclasses can narrow what is offered
' or extended by overriding IsValidTargetProperty and CanExtendProperty, both of which accept
' every property by default.
Imports garleDor.Arguments
Imports garleDor.Attributes
Imports garleDor.Interfaces
Imports garleDor.Rules
Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class PropertyExtensionInput
    Inherits InputSignalIndicatorBaseSuper
    Implements IRequestAddinEditorContext, ICreateCustomDataFormList, IExtendAddinProperties, IGenerateDataFormDisplayRules
    <FormDisplayReadonly>
    <Display(Order:=-150 * 1000 - 1)> Public Property Target_Property As String
    ''' <summary>
    ''' Hidden from the form but shares the target's order value, so it holds the reflected property
    ''' alongside its name.
    ''' </summary>
    <HideFormMember>
    <Display([Order]:=-150 * 1000 - 1)> Public Property Target_PropertyInfo As PropertyInfo
    ''' <summary>
    ''' By default validation is skipped before the extension is used.
    ''' </summary>
    <Display([Order]:=-150 * 1000)> Public Property Validation_Behavior As EnumPropertyExtensionInputBehavior = EnumPropertyExtensionInputBehavior.Ignore_Validation_Before_Using_Extension
    Public Enum EnumPropertyExtensionInputBehavior
        Perform_Validation_Before_Using_Extension
        Ignore_Validation_Before_Using_Extension
    End Enum
    Public Event OnRequestAddinContext As IRequestAddinEditorContext.OnRequestAddinContextEventHandler Implements IRequestAddinEditorContext.OnRequestAddinContext
    ''' <summary>
    ''' Handlers fill args in place; if no handler is attached, the returned context is a default,
    ''' unfilled instance.
    ''' </summary>
    Protected Function GetAddinEditorContext() As AddinEditorContext
        Dim args As New AddinEditorContext()
        RaiseEvent OnRequestAddinContext(args)
        Return args
    End Function

    Private Function IRequestAddinEditorContext_GetAddinEditorContext() As Arguments.AddinEditorContext Implements Interfaces.IRequestAddinEditorContext.GetAddinEditorContext
        Return GetAddinEditorContext()
    End Function
    Public Overridable Function GetCustomDataFormList(PropertyName As String) As List(Of KeyValuePair(Of String, String)) Implements ICreateCustomDataFormList.GetCustomDataFormList
        Dim choices As New List(Of KeyValuePair(Of String, String))
        Select Case PropertyName
            Case NameOf(Target_Property)
                Dim context = GetAddinEditorContext()
                Dim targets As New List(Of PropertyInfo)
                ' Each link of the chain is checked; if any is Nothing, targets stays empty and no
                ' choices are returned.
                If context IsNot Nothing AndAlso context.Current IsNot Nothing AndAlso context.Current.Parent IsNot Nothing AndAlso context.Current.Parent.Input IsNot Nothing Then

                    targets = context.Current.Parent.Input.GetType.GetProperties.ToList
                End If

                targets.ForEach(Sub(o)
                                    If IsValidTargetProperty(o) Then
                                        ' The key is the bare property name, and the display text
                                        ' adds the suffix " eer".
                                        choices.Add(New KeyValuePair(Of String, String)(o.Name, o.Name & " eer"))
                                    End If

                                End Sub)

        End Select
        ' For any property name other than Target_Property, the list comes back empty.
        Return choices
    End Function

    Public Overridable Function IsValidTargetProperty(p As PropertyInfo) As Boolean
        Return True
    End Function

    Public Function GetDataFormDisplayRules(PropertyName As String) As DataFormDisplayRule Implements IGenerateDataFormDisplayRules.GetDataFormDisplayRules
        ' Every property gets a new default rule, whatever its name.
        Return New DataFormDisplayRule
    End Function

    Public Overridable Function CanExtendProperty(p As PropertyInfo) As Boolean Implements IExtendAddinProperties.CanExtendProperty
        Return True
    End Function
End Class
End Namespace
