' Carries one export request: the data set to write, the target file path, the output format and a
' cancelled-or-failed flag.
Imports System.Data

Namespace Tools
<Serializable()> _
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public NotInheritable Class ExportArgument

    ''' <summary>
    ''' Starts True, so a request counts as cancelled or failed until code sets it to False.
    ''' </summary>
    Public Property CancelOrFailed As Boolean = True

    Public Property Dataset As System.Data.DataSet = New DataSet()

    Public Property TargetFilePath As String

    Public Property CommandKey As garleDor.Tools.Export.ExportFormats = Tools.Export.ExportFormats.Excel

End Class

End Namespace
