' Supplies a toolbar image as a WPF ImageSource.
Imports System.Windows.Media

Namespace Interfaces
Public Interface IAddinToolbarImage
    ReadOnly Property ToolbarImage As ImageSource


End Interface

End Namespace
