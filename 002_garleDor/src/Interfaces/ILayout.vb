' Writes layout into a supplied XElement and reads it back from one.
Imports System.Xml.Linq

Namespace Interfaces
    Public Interface ILayout
        Sub SaveLayout(e As XElement)
        Sub LoadLayout(e As XElement)


    End Interface
End Namespace
