' Serializable, COM-visible event carrying a type enumeration, whose zero value is None_Set, and a
' free-form data string; it derives from SuperBaseAbstract.
Namespace Abstracts
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    Public Class LinxClientCallBackEvent
        Inherits SuperBaseAbstract

        Public Enum EnumEventType
            None_Set
            Order_Cancelled
            Order_Placed
            Order_Rejected
        End Enum

        Public Property data As String
    End Class
End Namespace
