' Output holding one QuoteSignalOutputItem, which the constructor creates, so HasData stays True
' unless Data is later set to Nothing.
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public NotInheritable Class QuoteSignalOutput
    Inherits OutputTechnicalBase

    Public Overrides Function HasData() As Boolean
        Return Me.Data IsNot Nothing
    End Function

    Public Property Data As QuoteSignalOutputItem

    Public Sub New()
        Me.Data = New QuoteSignalOutputItem
    End Sub

End Class
End Namespace
