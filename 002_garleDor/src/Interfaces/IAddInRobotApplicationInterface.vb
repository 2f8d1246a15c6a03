' WCF and COM contract for controlling robots one at a time by a RobotGUID string, or all at once
' through the parameterless All variants: dock and undock, online and offline, full reset and
' performance-metric reset. Each call answers with a GenericResponse(Of Boolean).
Imports System.ServiceModel
Imports garleDor.Response

Namespace Interfaces
<ServiceContract()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Interface IAddInRobotApplicationInterface
    <OperationContract()>
    Function UnDockRobot(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    <OperationContract()>
    Function DockRobot(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    <OperationContract()>
    Function DockAllRobots() As GenericResponse(Of Boolean)

    <OperationContract()>
    Function UnDockAllRobots() As GenericResponse(Of Boolean)

    <OperationContract()>
    Function PlaceRobotOnline(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    <OperationContract()>
    Function TakeRobotOffline(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    ''' <summary>
    ''' ResetRobot and ResetRobotPerformanceMetrics are separate operations; only the metrics reset
    ''' has an all-robots form.
    ''' </summary>
    <OperationContract()>
    Function ResetRobot(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    <OperationContract()>
    Function ResetRobotPerformanceMetrics(ByVal RobotGUID As String) As GenericResponse(Of Boolean)

    <OperationContract()>
    Function ResetAllRobotsPerformanceMetrics() As GenericResponse(Of Boolean)

    <OperationContract()>
    Function TakeAllRobotsOffline() As GenericResponse(Of Boolean)

    <OperationContract()>
    Function PlaceAllRobotsOnline() As GenericResponse(Of Boolean)

End Interface

End Namespace
