' Sealed Quote subclass that carries a decimal Weighting, built empty or loaded from an XElement.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Abstracts
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual), Bindable(True)>
Public NotInheritable Class WeightedQuote
    Inherits Quote

    Public Sub New()

    End Sub

    Public Sub New(ByVal e As XElement)
        Me.Load(e)
    End Sub

    ''' <summary>
    ''' Starts at 1, and this is set before either constructor body runs.
    ''' </summary>
    Public Property Weighting As Decimal = 1


End Class
End Namespace
