Namespace Addin
''' <summary>
''' The base of the parts a box add-in keeps: behavior, data, header and permissions.
''' </summary>
<Serializable>
Public MustInherit Class BoxInfoBase
    Inherits Abstracts.BaseAbstract
    Implements IDisposable

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
End Namespace
