Imports System.Windows.Forms

Namespace Abstracts
    ''' <summary>
    ''' Holder for a file dialog filter. The parameterless constructor leaves both fields Nothing.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class DialogFilter
        'filter extension or mime-type dependent on application
        Public ExtensionFilter As String
        Public Description As String

        'dont like the default.  app provides their own mime-type on a per use case
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(e As String, d As String)
            MyBase.New()
            ExtensionFilter = e
            Description = d
        End Sub

    End Class
End Namespace
