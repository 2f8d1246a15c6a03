' Watches one add-in file on disk and reloads the add-in when that file changes. On each change it
' flags the add-in as changed, loads an assembly via ScriptingHelper, and creates a new instance
' of the add-in's own runtime class. That instance is stored as the add-in's loaded state. If the
' path is empty or missing, the constructor returns early and no watcher is created, so no reload
' ever happens. The shared CleanVersions deletes the numbered .dll files that sit beside the
' original.
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Response
Imports garleDor.Scripting
Imports System.IO

Namespace Addin
Public Class AddinFromFileHelper
    Sub New(e As IAddinFromFileWithUpdate, PathToAddinFile As String)


        ' In VB, comparing a String to Nothing with = also matches an empty string, so both cases
        ' end construction here.
        If PathToAddinFile = Nothing Then Exit Sub
        If Not File.Exists(PathToAddinFile) Then Exit Sub

        _Addin = e
        _PathToAddinFile = PathToAddinFile
        ' The runtime class name of the current add-in is kept so the freshly loaded assembly can
        ' create that same type.
        _AssemblyClassFullName = e.GetType.FullName
        Try
            watcher = New FileSystemWatcher
            Dim FileInformation As New FileInfo(_PathToAddinFile)
            watcher.Path = FileInformation.Directory.FullName
            watcher.Filter = FileInformation.Name

            watcher.NotifyFilter = watcher.NotifyFilter Or NotifyFilters.FileName Or NotifyFilters.Attributes Or NotifyFilters.LastWrite Or NotifyFilters.LastAccess


            ' Events start only after Path and Filter are set. Any exception during setup is
            ' swallowed, which leaves the helper without change events.
            watcher.EnableRaisingEvents = True
        Catch ex As Exception

        End Try


    End Sub
    Dim _Addin As IAddinFromFileWithUpdate
    Dim _PathToAddinFile As String
    Dim _AssemblyClassFullName As String


    WithEvents watcher As System.IO.FileSystemWatcher

    Private Sub OnChanged(Source As Object, e As System.IO.FileSystemEventArgs) Handles watcher.Changed
        _Addin.FileHasChanged = True
        ' The second argument is the first numbered path that does not yet exist on disk.
        Dim loadResult = ScriptingHelper.LoadAssemblyFromFile(_PathToAddinFile, CopyVersionOfExe(_PathToAddinFile))
        If loadResult.Errors.HasErrors Then
        Else
            If loadResult.Data Is Nothing Then

            Else
                Try
                    ' The type is looked up ignoring case. A failed creation leaves
                    ' LoadedAddinState as it was, while FileHasChanged stays True.
                    _Addin.LoadedAddinState = loadResult.Data.CreateInstance(_AssemblyClassFullName, True)
                Catch ex As Exception

                End Try
            End If


        End If

    End Sub
    ''' <summary>
    ''' Example: for x.dll, when x.dll.v1.dll and x.dll.v2.dll exist, the loop stops at i = 3 and
    ''' returns x.dll.v3.dll.
    ''' </summary>
    Private Function CopyVersionOfExe(filePath As String) As String
        Dim i As Integer = 1
        Dim candidate As String = filePath & String.Format(".v{0}.dll", i)
        While File.Exists(candidate)
            i += 1
            candidate = filePath & String.Format(".v{0}.dll", i)
        End While
        Return candidate
    End Function
    Public Shared Sub CleanVersions(p As String)
        Try
            Dim FileInformation As New FileInfo(p)
            ' For x.dll the search pattern is "x.dll.*", which matches names such as x.dll.v1.dll.
            Dim files = Directory.GetFiles(FileInformation.Directory.FullName, String.Format("{0}{1}", FileInformation.Name, ".*"))
            For Each item In files
                Try
                    ' The original file is skipped; the remaining checks keep only names that
                    ' contain the original path and end in .dll, ignoring case.
                    If CommonShared.StringEquals(p, item) Then Continue For
                    If Not item.ToLower.Contains(p.ToLower) Then Continue For
                    If Not item.ToLower.EndsWith(".dll") Then Continue For
                    File.Delete(item)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace
