' Stand-in for the garleDor trading platform's system information: Ping, and the add-in DLLs of
' the data folder's addins folder.
Imports garleDor.Addin
Imports garleDor.Interfaces
Imports garleDor.IOUtil
Imports garleDor.Response

''' <summary>
''' Ping answers with a new BasicResponse, GetAddinDllPaths lists the .dll files in the data
''' folder's addins subfolder (an empty list when that folder is missing), and the file-watching and
''' folder members throw NotSupportedException.
''' </summary>
Public Class SystemInfoApplication
    Implements IAddInSystemInfoInterface

    Private ReadOnly Platform As Platform

    Public Sub New(p As Platform)
        Platform = p
    End Sub

    Public Function Ping() As BasicResponse Implements IAddInSystemInfoInterface.Ping
        Return New BasicResponse
    End Function

    Public Function GetAddinDllPaths() As GenericResponse(Of List(Of String)) Implements IAddInSystemInfoInterface.GetAddinDllPaths
        Dim folder = Path.Combine(Platform.DataFolder, "addins")
        Return New GenericResponse(Of List(Of String))(If(Directory.Exists(folder), Directory.GetFiles(folder, "*.dll").ToList, New List(Of String)))
    End Function

    ' What no job of the example calls is not part of this stand-in.

    Public Function GetApplicationPathFolder(ByVal e As AddInSystemInfoApplication.EnumSubDirectory) As String Implements IAddInSystemInfoInterface.GetApplicationPathFolder
        Throw New NotSupportedException()
    End Function

    Public Function GetWatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As ScriptFileWatcherReferenence Implements IAddInSystemInfoInterface.GetWatchFileStart
        Throw New NotSupportedException()
    End Function

    Public Function WatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse Implements IAddInSystemInfoInterface.WatchFileStart
        Throw New NotSupportedException()
    End Function

    Public Function WatchFileStop(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse Implements IAddInSystemInfoInterface.WatchFileStop
        Throw New NotSupportedException()
    End Function

    Public Function WatchFileExist(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean Implements IAddInSystemInfoInterface.WatchFileExist
        Throw New NotSupportedException()
    End Function

    Public Function WatchFileChanged(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean Implements IAddInSystemInfoInterface.WatchFileChanged
        Throw New NotSupportedException()
    End Function

End Class
