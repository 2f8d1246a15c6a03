Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts

Namespace Data
''' <summary>
''' A property of another add-in's input (its source) that a box maps onto its own form. Only
''' the names are saved; the platform resolves Property when the box runs.
''' </summary>
<Serializable, ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class PropertyMappingReference
    Inherits BaseAbstract
    Implements IDisposable

    Public Sub New()
    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    ''' <summary>
    ''' The ItemGUID of the source input.
    ''' </summary>
    Public Property SourceGUID As String
    ''' <summary>
    ''' The full type name of the source input.
    ''' </summary>
    Public Property TypeName As String
    Public Property PropertyName As String
    ''' <summary>
    ''' Mappings that share a key show as one entry on the box's form.
    ''' </summary>
    Public Property GroupedMappingKey As String

    <NonSerialized>
    Private _Property As PropertyInfoShell
    <Bindable(False)>
    Public Property [Property] As PropertyInfoShell
        Get
            Return _Property
        End Get
        Set(value As PropertyInfoShell)
            _Property = value
        End Set
    End Property

    Public Function HasGroupedMappingKey() As Boolean
        Return GroupedMappingKey <> Nothing
    End Function

    Public Function IsMatchByTypeGroupKey(ByVal iTypeName As String, ByVal iGroupKey As String) As Boolean
        Return CommonShared.StringEquals(TypeName, iTypeName) AndAlso iGroupKey <> Nothing AndAlso CommonShared.StringEquals(GroupedMappingKey, iGroupKey)
    End Function

    Public Function IsMatchByNameAndType(ByVal p As PropertyInfoShell) As Boolean
        Return p IsNot Nothing AndAlso CommonShared.StringEquals(PropertyName, p.Name) AndAlso
            (p.SourceObject Is Nothing OrElse CommonShared.StringEquals(TypeName, p.SourceObject.GetType.FullName))
    End Function

    Public Function IsMatchTypeByGUIDAndName(ByVal iSourceGUID As String, ByVal iName As String) As Boolean
        Return CommonShared.StringEquals(SourceGUID, iSourceGUID) AndAlso CommonShared.StringEquals(PropertyName, iName)
    End Function

    ''' <summary>
    ''' The same property of the same source.
    ''' </summary>
    Public Overrides Function IsTheSame(ByVal e As BaseAbstract) As Boolean
        Dim r = TryCast(e, PropertyMappingReference)
        Return r IsNot Nothing AndAlso CommonShared.StringEquals(TypeName, r.TypeName) AndAlso IsMatchTypeByGUIDAndName(r.SourceGUID, r.PropertyName)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Property = Nothing
    End Sub

End Class
End Namespace
