Imports System.Runtime.InteropServices

Namespace Addin
''' <summary>
''' An add-in whose input and output types are given by the deriving class.
''' </summary>
<Serializable()>
Public MustInherit Class AddinGenericBase(Of TIn, TOut)
    Inherits AddinBase

    Public Overridable Function GetData(e As TIn) As TOut
        Return Nothing
    End Function

End Class
End Namespace
