Imports System.Reflection
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices

Namespace Attributes
<System.Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class FormCustomControlAttribute
    Inherits System.Attribute

    Public CustomControl As EnumCustomControl = EnumCustomControl.DecimalUpDown

    Public Sub New(e As EnumCustomControl)
        Me.CustomControl = e
    End Sub

    Public Sub New(e As EnumCustomControl, PropertyNameForControlStateManagement As String)
        Me.CustomControl = e
        Me.PropertyNameForControlStateManagement = PropertyNameForControlStateManagement
    End Sub

    ''' <summary>
    ''' Sets only the flag, so the shared name stays Nothing.
    ''' </summary>
    Public Sub New(e As EnumCustomControl, iUseParentForPropertyNameForControlStateManagement As Boolean)
        Me.CustomControl = e
        Me.UseParentForPropertyNameForControlStateManagement = iUseParentForPropertyNameForControlStateManagement
    End Sub

    ''' <summary>
    ''' We can uniquely identify a control for when we have to load it.
    ''' Leave nothing for UseParentForPropertyNameForControlStateManagement if you would like the control to persist across several properties
    ''' Properties that share the same name would share their state across different elements of a collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PropertyNameForControlStateManagement As String

    Public Property UseParentForPropertyNameForControlStateManagement As Boolean

    Public Enum EnumCustomControl
        DecimalUpDown
        SymbolInput
        Calendar
        CheckBox
        Memo
        Scripting_Control
        Textbox_Wider
        Value_Benchmark_Control
        ''' <summary>
        ''' Hidden_TextBox is fixed at 99. The others take 0 to 7 in declaration order, so
        ''' reordering them changes their numeric values.
        ''' </summary>
        Hidden_TextBox = 99
    End Enum

    ''' <summary>
    ''' With the flag set, the property's own name is the key, so each property keeps separate
    ''' state. Otherwise the shared name is returned, which is Nothing if it was never given.
    ''' </summary>
    Public Function GetPropertyNameForControlStateManagement(p As PropertyInfo) As String
        Return If(UseParentForPropertyNameForControlStateManagement,
            p.Name,
            PropertyNameForControlStateManagement)
    End Function

End Class
End Namespace
