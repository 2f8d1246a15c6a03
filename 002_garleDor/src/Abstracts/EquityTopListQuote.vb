' Sealed Quote subclass that adds an integer Rank and is exposed to COM and data binding.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Abstracts
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Bindable(True)>
Public NotInheritable Class EquityTopListQuote
    Inherits Quote

    ''' <summary>
    ''' Defaults to zero until set.
    ''' </summary>
    Public Property Rank As Integer

    Public Sub New()

    End Sub


End Class
End Namespace
