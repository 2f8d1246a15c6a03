' Attribute holding a message and two dates, both Date.MinValue until set; with only the default
' constructor, every value comes from named arguments.
Imports garleDor.Abstracts
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Namespace Attributes

<System.Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ObsoleteAddin
    Inherits System.Attribute

    Public Property Message As String

    Public Property StopDisplayingAfter As Date = Date.MinValue

    Public Property DateInitiated As Date = Date.MinValue

End Class

End Namespace
