' Wraps an object's saved XElement form in a serializable holder typed by T.
Imports System.Xml.Linq

Namespace Utility
<Serializable()>
Public Class SerializationAdapter(Of T As Abstracts.BaseAbstract)
    Public Property Data As XElement
    Public Sub New(ByVal a As Abstracts.BaseAbstract)
        Data = a.Save()
    End Sub
    Public Sub New()

    End Sub
End Class
End Namespace
