Namespace Data
    ''' <summary>
    ''' A property extension that an add-in's input offers for one of its properties.
    ''' </summary>
    <Serializable>
    Public Class InputPropertyExtender
    End Class
End Namespace
