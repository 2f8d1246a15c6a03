' Adds a runtime mode to indicator script inputs, plus a per-session flag recording whether a
' debugger has already been attached, kept in Session under one fixed key.
Imports garleDor.Attributes
Imports System.ComponentModel.DataAnnotations

Namespace Addin
<Serializable()> _
   <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
   <System.Runtime.InteropServices.ComVisible(True)> _
 Public Class ScriptInputBase
    Inherits InputIndicatorBase

    <Display(Description:="Sets mode that determines runtime behavior. If user selects DEBUG, the script developer should support that mode by launching debbuger.", Order:=-100000)> _
   <Attributes.HideFormMember()> _
   Public Runtime_Mode As AddInConnectionBase.EnumRuntimeMode
    ''' <summary>
    ''' Any mode other than Normal counts as debug.
    ''' </summary>
    Function IsDebugMode() As Boolean
        Return Runtime_Mode <> AddInConnectionBase.EnumRuntimeMode.Normal
    End Function

    Private Const DebuggerSessionKey As String = "__Debugger_HasAlreadyAttachedOnceThisSession"
    Function Debugger_HasAlreadyAttachedOnceThisSession() As Boolean
        ' Reads False until the set method runs, since False is passed as the fallback.
        Return Session(DebuggerSessionKey, False)
    End Function
    Sub Debugger_SetHasAlreadyAttachedOnceThisSession()
        Session(DebuggerSessionKey) = True
    End Sub
    Sub Debugger_ClearFlag_HasAlreadyAttachedOnceThisSession()
        Session(DebuggerSessionKey) = False
    End Sub

End Class
End Namespace
