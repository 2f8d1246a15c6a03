Imports System.IO
Imports System.Runtime.InteropServices
Imports garleDor.Interfaces
Imports garleDor.IOUtil
Imports garleDor.Response

Namespace Addin

''' <summary>
''' Facade of the host's system information (paths, file watching, Ping): every call is forwarded to Master.Applications.SystemInfo.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInSystemInfoApplication
    Inherits AddInBaseApplication
    Implements IAddInSystemInfoInterface

    ''' <summary>
    ''' The parameterless constructor calls AddInBaseApplication's parameterless constructor and
    ''' does nothing else.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' m is handed unchanged to AddInBaseApplication's constructor.
    ''' </summary>
    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' The folders of the platform's installation.
    ''' </summary>
    Public Enum EnumSubDirectory
        ''' <summary>
        ''' Members are passed unchanged to GetApplicationPathFolder. Root has the value 0, so it is
        ''' the default when no member is chosen.
        ''' </summary>
        Root
        Addins
        Charts
    End Enum

    ''' <summary>
    ''' Master.Applications.SystemInfo is looked up anew on every call and cast with CType. If the
    ''' host object does not implement IAddInSystemInfoInterface, the forwarded call throws
    ''' InvalidCastException then, not at construction.
    ''' </summary>
    Private Function SystemInfoInterface() As IAddInSystemInfoInterface
        Return CType(Master.Applications.SystemInfo, IAddInSystemInfoInterface)
    End Function

    Public Function GetAddinDllPaths() As GenericResponse(Of List(Of String)) Implements IAddInSystemInfoInterface.GetAddinDllPaths
        Return SystemInfoInterface.GetAddinDllPaths()
    End Function

    ''' <summary>
    ''' The parameter is this class's own nested enum, so callers and the host share one definition
    ''' of the folders.
    ''' </summary>
    Public Function GetApplicationPathFolder(ByVal e As AddInSystemInfoApplication.EnumSubDirectory) As String Implements IAddInSystemInfoInterface.GetApplicationPathFolder
        Return SystemInfoInterface.GetApplicationPathFolder(e)
    End Function

    ''' <summary>
    ''' Returns the watcher reference itself, while WatchFileStart returns only a BasicResponse.
    ''' </summary>
    Public Function GetWatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As ScriptFileWatcherReferenence Implements IAddInSystemInfoInterface.GetWatchFileStart
        Return SystemInfoInterface.GetWatchFileStart(OwnerGUID, f)
    End Function

    Public Function WatchFileStart(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse Implements IAddInSystemInfoInterface.WatchFileStart
        Return SystemInfoInterface.WatchFileStart(OwnerGUID, f)
    End Function

    ''' <summary>
    ''' Takes the same owner and file pair as WatchFileStart.
    ''' </summary>
    Public Function WatchFileStop(ByVal OwnerGUID As String, ByVal f As FileInfo) As BasicResponse Implements IAddInSystemInfoInterface.WatchFileStop
        Return SystemInfoInterface.WatchFileStop(OwnerGUID, f)
    End Function

    ''' <summary>
    ''' Returns a plain Boolean rather than a response, so there is no Errors list to report a
    ''' failure through.
    ''' </summary>
    Public Function WatchFileExist(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean Implements IAddInSystemInfoInterface.WatchFileExist
        Return SystemInfoInterface.WatchFileExist(OwnerGUID, f)
    End Function

    Public Function WatchFileChanged(ByVal OwnerGUID As String, ByVal f As FileInfo) As Boolean Implements IAddInSystemInfoInterface.WatchFileChanged
        Return SystemInfoInterface.WatchFileChanged(OwnerGUID, f)
    End Function

    ''' <summary>
    ''' Goes through the same SystemInfo lookup and cast as every other call here.
    ''' </summary>
    Public Function Ping() As BasicResponse Implements IAddInSystemInfoInterface.Ping
        Return SystemInfoInterface.Ping()
    End Function

End Class
End Namespace
