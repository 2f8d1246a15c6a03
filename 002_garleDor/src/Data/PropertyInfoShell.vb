Imports System.Globalization
Imports System.Reflection

Namespace Data
''' <summary>
''' A property of a source object shown on another object's data form: it reads and writes the
''' source object's property of that name.
''' </summary>
Public Class PropertyInfoShell
    Inherits PropertyInfo

    ''' <summary>
    ''' Copies the name and source GUID from the mapping. SourceObject is set only when the
    ''' mapping's Property is already resolved; otherwise it stays Nothing and each member gives its
    ''' empty answer until SourceObject is assigned.
    ''' </summary>
    Public Sub New(ByVal r As PropertyMappingReference)
        _Name = r.PropertyName
        SourceGUID = r.SourceGUID
        If r.Property IsNot Nothing Then SourceObject = r.Property.SourceObject
    End Sub

    Public Property SourceObject As Object
    Public Property SourceGUID As String

    ''' <summary>
    ''' The name is fixed at construction, and only SourceObject may change later.
    ''' </summary>
    Private ReadOnly _Name As String
    Public Overrides ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' The source object's own property; Nothing while there is no source object.
    ''' </summary>
    Private ReadOnly Property Inner As PropertyInfo
        Get
            If SourceObject Is Nothing Then Return Nothing
            ' Resolved by name on every access. A name the source type lacks gives Nothing, and a
            ' name matching more than one property makes GetProperty throw
            ' AmbiguousMatchException.
            Return SourceObject.GetType.GetProperty(_Name)
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType As Type
        Get
            ' Falls back to Object while Inner is Nothing, so PropertyType is never Nothing.
            Return If(Inner?.PropertyType, GetType(Object))
        End Get
    End Property

    Public Overrides ReadOnly Property Attributes As PropertyAttributes
        Get
            ' Always None, whatever flags the source property carries.
            Return PropertyAttributes.None
        End Get
    End Property

    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return Inner IsNot Nothing AndAlso Inner.CanRead
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return Inner IsNot Nothing AndAlso Inner.CanWrite
        End Get
    End Property

    Public Overrides ReadOnly Property DeclaringType As Type
        Get
            ' Taken from the source property, so this is Nothing while unresolved.
            Return Inner?.DeclaringType
        End Get
    End Property

    Public Overrides ReadOnly Property ReflectedType As Type
        Get
            Return Inner?.ReflectedType
        End Get
    End Property

    Public Overrides Function GetAccessors(nonPublic As Boolean) As MethodInfo()
        Return If(Inner?.GetAccessors(nonPublic), New MethodInfo() {})
    End Function

    Public Overrides Function GetGetMethod(nonPublic As Boolean) As MethodInfo
        Return Inner?.GetGetMethod(nonPublic)
    End Function

    Public Overrides Function GetSetMethod(nonPublic As Boolean) As MethodInfo
        Return Inner?.GetSetMethod(nonPublic)
    End Function

    Public Overrides Function GetIndexParameters() As ParameterInfo()
        ' Reports no index parameters even when the source property is an indexer.
        Return New ParameterInfo() {}
    End Function

    ''' <summary>
    ''' Reads the source object's property, whatever object is passed.
    ''' </summary>
    Public Overrides Function GetValue(obj As Object, invokeAttr As BindingFlags, binder As Binder, index() As Object, culture As CultureInfo) As Object
        ' obj is ignored. For example, GetValue(formObject, ...) returns SourceObject's value, so
        ' every target reads the same source. The result is Nothing while unresolved.
        Return Inner?.GetValue(SourceObject, invokeAttr, binder, index, culture)
    End Function

    Public Overrides Sub SetValue(obj As Object, value As Object, invokeAttr As BindingFlags, binder As Binder, index() As Object, culture As CultureInfo)
        ' Likewise writes to SourceObject and ignores obj. While unresolved, the write is dropped
        ' without an error.
        Inner?.SetValue(SourceObject, value, invokeAttr, binder, index, culture)
    End Sub

    Public Overrides Function GetCustomAttributes(inherit As Boolean) As Object()
        ' Attributes come from the source property, so a marker such as HideFormMemberAttribute on
        ' it also applies to the shell. The result is empty while unresolved.
        Return If(Inner?.GetCustomAttributes(inherit), New Object() {})
    End Function

    Public Overrides Function GetCustomAttributes(attributeType As Type, inherit As Boolean) As Object()
        Return If(Inner?.GetCustomAttributes(attributeType, inherit), New Object() {})
    End Function

    Public Overrides Function IsDefined(attributeType As Type, inherit As Boolean) As Boolean
        Return Inner IsNot Nothing AndAlso Inner.IsDefined(attributeType, inherit)
    End Function

End Class
End Namespace
