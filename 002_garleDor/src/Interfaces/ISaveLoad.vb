' Serializes the implementer to an XElement and restores it from one.
Imports System.Xml.Linq

Namespace Interfaces
    Public Interface ISaveLoad
        Function Save() As XElement
        Sub Load(e As XElement)
    End Interface
End Namespace
