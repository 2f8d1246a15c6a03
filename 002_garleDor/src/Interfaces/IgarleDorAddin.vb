Namespace Interfaces
    ''' <summary>
    ''' What the platform asks of every add-in: its class information, its icon, its user interface
    ''' and whether it was disposed.
    ''' </summary>
    Public Interface IgarleDorAddin
        Inherits IAddinClassInfo, IAddinIcon, IStartUpUI, IDisposed
    End Interface
End Namespace
