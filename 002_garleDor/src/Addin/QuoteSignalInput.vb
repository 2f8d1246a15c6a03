' COM-visible input for quote signals that adds nothing to InputBase.
Imports System.Runtime.InteropServices
Namespace Addin
<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class QuoteSignalInput
    Inherits InputBase

End Class

End Namespace
