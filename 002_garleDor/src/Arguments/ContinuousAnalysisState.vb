' An empty abstract base over BaseAbstract, serializable and COM-visible, that analysis state
' types derive from.
Imports garleDor.Abstracts

Namespace Arguments
    <Serializable()> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public MustInherit Class ContinuousAnalysisState : Inherits BaseAbstract
        
    End Class
End Namespace
