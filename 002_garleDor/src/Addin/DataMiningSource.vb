' A COM-visible, serializable holder that bundles a market condition status, a technical output
' used as the data source, and an input object.
Imports garleDor.Abstracts
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class DataMiningSource
    Public Property ConditionStatus As garleDor.Abstracts.MarketConditionStatus
    Public Property DataSource As OutputTechnicalBase
    Public Property Input As InputBase
End Class
End Namespace
