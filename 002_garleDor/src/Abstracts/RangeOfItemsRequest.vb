' Describes which items to take from a collection (all of them, the first ones or the last ones)
' and the maximum number to take.
Imports System.Runtime.InteropServices
Namespace Abstracts
    <Serializable(), System.Runtime.InteropServices.ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public NotInheritable Class RangeOfItemsRequest
        Enum EnumType
            All = 0
            First = 1
            Last = 2
        End Enum

        Public Property MaxItems As Integer
        Public Property SelectionType As EnumType
        Public Sub New()
        End Sub
    End Class

End Namespace
