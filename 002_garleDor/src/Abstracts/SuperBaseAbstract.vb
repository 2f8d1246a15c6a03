Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts
''' <summary>
''' Adds to the serialization base what most objects share: the errors of their last IsValid
''' and the data source context (live, back- or forward-testing time) they are computed in.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class SuperBaseAbstract : Inherits SuperSubBaseAbstract

    <Bindable(False)>
    <Display(AutoGenerateField:=False)>
    Public ReadOnly Property Errors As New Errors

    <Bindable(False)>
    <Display(AutoGenerateField:=False)>
    Public Property DataSourceContext As New Data.DataSourceContext

End Class
End Namespace
