Imports System.ServiceModel

Namespace Addin
''' <summary>
''' Behavior(permanent properties) of the Box Addin
''' </summary>
<Serializable>
Public NotInheritable Class BoxBehavior
    Inherits BoxInfoBase


    ''' <summary>
    ''' Selects the box add-in type; kept with the other permanent properties when the behavior is
    ''' serialized.
    ''' </summary>
    Public BoxAddinType As BoxInput.EnumBoxAddinType


End Class

''' <summary>
''' Holds the data of the Box Addin
''' </summary>
<Serializable>
Public NotInheritable Class BoxData
    Inherits BoxInfoBase

End Class

''' <summary>
''' Info Header Data of the BoxAddin
''' </summary>
<Serializable>
Public NotInheritable Class BoxHeaderInfo
    Inherits BoxInfoBase

    Public Property Title As String
    Public Property Description As String

End Class
End Namespace
