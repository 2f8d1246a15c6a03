' Supplies WPF MenuItem objects to extend a context menu.
Imports System.Windows.Controls

Namespace Interfaces
    Public Interface IExtendContentMenu
        Function GetExtendedContextMenu() As List(Of MenuItem)
    End Interface
End Namespace
