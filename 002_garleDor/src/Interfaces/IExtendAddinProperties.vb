Imports System.Reflection


Namespace Interfaces
    ''' <summary>
    ''' Place a control next to a member of the Addin. This control is shared between all instances of same type of addin
    ''' </summary>
    Public Interface IExtendAddinProperties

        ''' <summary>
        ''' Answers, for each PropertyInfo, whether a control is placed next to it.
        ''' </summary>
        Function CanExtendProperty(p As PropertyInfo) As Boolean


    End Interface
End Namespace
