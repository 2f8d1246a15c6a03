Imports System.Xml.Linq

Namespace Interfaces
    ''' <summary>
    ''' Establishes the ability to register a SaveLoadCustomControlSetting
    ''' </summary>
    Public Interface ISaveLoadCustomControlSettingResponse
        ''' <summary>
        ''' Loading is a direct call, while saving is requested through the event, which carries the
        ''' target XElement.
        ''' </summary>
        Sub LoadCustomControlSetting(ByVal e As XElement)
        Event OnSaveCustomControlSettingRequest(ByVal e As XElement, sender As Object)
    End Interface
End Namespace
