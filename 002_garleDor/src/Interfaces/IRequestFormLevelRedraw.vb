' Declares two interfaces, each with a redraw-request event that carries its sender: one for the
' form and one for form-level images.
Namespace Interfaces
    Public Interface IRequestFormRedraw
        Event OnRequestFormRedraw(ByVal Sender As Object)
    End Interface

    Public Interface IRequestFormLevelImageRedraw
        Event OnRequestFormLevelImageRedraw(ByVal Sender As Object)

    End Interface

End Namespace
