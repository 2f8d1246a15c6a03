' WCF and COM contract for host system details: add-in DLL paths, an application folder picked by
' EnumSubDirectory, and file watching. Every watch call takes an owner GUID string together with a
' FileInfo, so the same pair is passed to start, stop and query a watch. Ping takes no input and
' returns only a BasicResponse.
Imports System.IO
Imports System.ServiceModel
Imports garleDor.Addin
Imports garleDor.IOUtil
Imports garleDor.Response

Namespace Interfaces
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInSystemInfoInterface


    <OperationContract()>
    Function GetAddinDllPaths() As GenericResponse(Of List(Of String))

    <OperationContract()>
    Function GetApplicationPathFolder(ByVal e As AddInSystemInfoApplication.EnumSubDirectory) As String

    <OperationContract()>
    Function GetWatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As ScriptFileWatcherReferenence

    <OperationContract()>
    Function WatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse

    <OperationContract()>
    Function WatchFileStop(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse

    <OperationContract()>
    Function WatchFileExist(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean

    <OperationContract()>
    Function WatchFileChanged(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean

    <OperationContract()>
    Function Ping() As BasicResponse
End Interface

End Namespace
