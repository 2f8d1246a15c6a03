' Adds to the add-in metadata a list of parameter descriptions, built from another object's public
' properties by reflection and saved along with the rest of the object. AddParameters replaces the
' list: it filters and orders the properties of the given object and turns each one into an
' AddinParameter with a name and a description. Save calls the base serialization and then appends
' a Parameters element that holds each parameter's own saved form, in list order.
Imports garleDor.Abstracts
Imports garleDor.Attributes
Imports System.Linq
Imports System.Reflection
Imports System.ComponentModel.DataAnnotations
Imports System.Xml.Linq

Namespace Addin
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class AddinClassInfoHelpExtension : Inherits AddinClassInfo
        Private _Parameters As List(Of AddinParameter) = New List(Of AddinParameter)
        Public Property Parameters() As List(Of AddinParameter)
            Get
                Return _Parameters
            End Get
            Set(ByVal value As List(Of AddinParameter))
                _Parameters = value
            End Set
        End Property

        ''' <summary>
        ''' The Parameters child is added after whatever the base Save wrote. An empty list still
        ''' adds an empty Parameters element.
        ''' </summary>
        Public Overrides Function Save() As XElement
            Dim result As XElement = MyBase.Save()
            Dim oParams = SuperSubBaseAbstract.CreateNewByName("Parameters")
            For Each o As AddinParameter In Me.Parameters
                oParams.Add(o.Save)
            Next
            result.Add(oParams)
            Return result
        End Function

        Public Sub AddParameters(ByVal ll As Object)
            ' A Nothing argument returns before Clear, so the existing parameters stay. Any other
            ' argument discards them first, even if it yields no properties.
            If ll Is Nothing Then Return
            Me.Parameters.Clear()
            Dim allProperties As PropertyInfo() = ll.GetType.GetProperties
            ' The first matching rule decides. Types named Color or Pen are dropped by simple type
            ' name, whatever their namespace. HideFormMemberAttribute drops the property.
            ' BindableAttribute includes it only when Bindable is true, even if DisplayAttribute
            ' is present. DisplayAttribute alone includes it, and otherwise CanReadWrite decides.
            ' An exception during any check excludes the property.
            Dim props = allProperties.Where(Function(p As PropertyInfo)
                                     Try
                                         If p.PropertyType.Name = "Color" Then
                                             Return False
                                         End If
                                         If p.PropertyType.Name = "Pen" Then
                                             Return False
                                         End If
                                         If Attribute.IsDefined(p, GetType(HideFormMemberAttribute), True) Then
                                             Return False
                                         End If
                                         If Attribute.IsDefined(p, GetType(System.ComponentModel.BindableAttribute), True) Then
                                             Return CType(Attribute.GetCustomAttribute(p, GetType(System.ComponentModel.BindableAttribute), True), System.ComponentModel.BindableAttribute).Bindable
                                         End If
                                         If Attribute.IsDefined(p, GetType(DisplayAttribute), True) Then
                                             Return True
                                         End If
                                         Return SuperSubBaseAbstract.CanReadWrite(p)
                                     Catch ex As Exception
                                         Return False
                                     End Try
                                 End Function).OrderBy(Function(p As PropertyInfo)
                                                           Dim oDisplay As DisplayAttribute = CType(Attribute.GetCustomAttribute(p, GetType(DisplayAttribute), True), DisplayAttribute)
                                                           ' The sort key is the DisplayAttribute order, and it
                                                           ' is 1 when the attribute is missing or its Order is
                                                           ' unset. So Order 0 sorts before undecorated
                                                           ' properties and Order 2 after them. OrderBy is
                                                           ' stable, so equal keys keep the order GetProperties
                                                           ' returned.
                                                           Dim iOrder As Integer = 1
                                                           If oDisplay IsNot Nothing Then
                                                               iOrder = If(Not oDisplay.GetOrder().HasValue, 1, oDisplay.Order)
                                                           End If
                                                           Return iOrder
                                                       End Function)

            Dim par As AddinParameter = New AddinParameter 
            props.ToList.ForEach(Sub(e As System.Reflection.PropertyInfo)
                                     par = New AddinParameter()
                                     If Attribute.IsDefined(e, GetType(DisplayAttribute), True) Then
                                         par.Description = CType(Attribute.GetCustomAttribute(e, GetType(DisplayAttribute), True), DisplayAttribute).GetDescription
                                         par.Name = CType(Attribute.GetCustomAttribute(e, GetType(DisplayAttribute), True), DisplayAttribute).Name

                                     End If
                                     ' VB treats an empty string as equal to Nothing here, so a
                                     ' missing or empty Display name falls back to the property
                                     ' name with underscores turned into spaces: Fast_Period
                                     ' becomes "Fast Period". Only Name and Description are filled
                                     ' in, and the property's value is not read.
                                     If par.Name = Nothing Then
                                         par.Name = e.Name.Replace("_", " ")
                                     End If
                                     Me.Parameters.Add(par)
                                 End Sub)

        End Sub
         
    End Class
End Namespace
