Imports System.Runtime.InteropServices

Namespace Addin
''' <summary>
''' The base of every add-in's output.
''' </summary>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class OutputBase
    Inherits Abstracts.BaseAbstract

End Class

''' <summary>
''' The output of a technical add-in (signal, study, pattern, extension, notification): one that
''' may or may not have produced data.
''' </summary>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class OutputTechnicalBase
    Inherits OutputBase

    Public Overridable Function HasData() As Boolean
        Return False
    End Function

End Class
End Namespace
