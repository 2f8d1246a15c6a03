' Base quote-signal add-in whose default GetData returns a new QuoteSignalOutput, whose
' constructor already fills Data.
Namespace Addin
<Serializable()> _
Public MustInherit Class QuoteSignalBase
    Inherits AddinBase
    Implements IQuoteSignal

    Public Overridable Function GetData(ByVal e As QuoteSignalInput) As QuoteSignalOutput Implements IQuoteSignal.GetData
        Return New QuoteSignalOutput
    End Function
End Class
End Namespace
