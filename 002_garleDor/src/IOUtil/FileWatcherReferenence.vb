Imports System.IO

Namespace IOUtil

''' <summary>
''' Watches one file for its owner and calls FileChanged each time the file changes.
''' </summary>
Public Class FileWatcherReferenence

    Public Sub New()

    End Sub

    Public Sub New(ByVal ownerGUID As String, f As FileInfo)
        Me.OwnerGUID = ownerGUID
        Me.File = f
        _Watcher = New FileSystemWatcher(f.DirectoryName, f.Name) With {.NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.Size}
        AddHandler _Watcher.Changed, AddressOf FileChanged
        _Watcher.EnableRaisingEvents = True
    End Sub

    Private _Watcher As FileSystemWatcher

    Public Property OwnerGUID As String
    Public Property File As FileInfo

    Public Overridable Sub FileChanged(sender As Object, e As FileSystemEventArgs)

    End Sub

End Class
End Namespace
