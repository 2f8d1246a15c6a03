' Supplies an add-in icon as a WPF ImageSource.
Imports System.Drawing
Imports System.Windows.Media

Namespace Interfaces
Public Interface IAddinIcon

    ReadOnly Property Icon As ImageSource

End Interface

End Namespace
