' Stand-in for the garleDor trading platform (the host program, not part of this project): it
' hosts the library's Linx services, as the platform does, over a Master that does the
' platform's work in memory from a data folder (see README, "Platform stand-in").
Imports System.Reflection
Imports System.ServiceModel
Imports garleDor.Linx.API.Configuration
Imports garleDor.Linx.API.Interfaces
Imports garleDor.Linx.Utility

Public Module Program

    ''' <summary>
    ''' PlatformStandIn [host:port] [data folder]: host and port default to the library's
    ''' "localhost:9000", the folder to the current one. Runs until stopped.
    ''' </summary>
    Sub Main(args As String())
        Dim config As New ServiceHostConfiguration With {
            .Master = New Platform(If(args.Length > 1, args(1), Environment.CurrentDirectory))}
        If args.Length > 0 Then config.Host = args(0)
        For Each address In Host(config)
            Console.WriteLine("Listening on " & address)
        Next
        Console.WriteLine("garleDor platform stand-in is running; stop it with Ctrl+C.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' One ServiceHost for each Linx service class of the library that implements a service
    ''' contract, at the address the library gives it; returns the addresses.
    ''' </summary>
    Function Host(config As ServiceHostConfiguration) As List(Of String)
        Dim addresses As New List(Of String)
        Dim sharing As New PortSharing(config.Host)
        Dim types As Type()
        Try
            types = GetType(LinxUtility).Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' The WPF windows of the library do not load here; the services do.
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray
        End Try
        For Each t In types.Where(Function(x) LinxUtility.IsLinxServiceObject(x))
            Dim contracts = t.GetInterfaces().Where(Function(i) i.IsDefined(GetType(ServiceContractAttribute), False)).ToList
            If contracts.Count = 0 Then Continue For
            Dim service = CType(Activator.CreateInstance(t), ILinxServiceProviderBase)
            service.ConnectService(config)
            Dim sh As New ServiceHost(service)
            With sh.Description.Behaviors.Find(Of ServiceBehaviorAttribute)()
                .InstanceContextMode = InstanceContextMode.Single
                .IncludeExceptionDetailInFaults = config.IncludeExceptionDetailInFaults
            End With
            Dim address = LinxUtility.GetServiceFullAddress(config, t)
            Dim listenAt = sharing.Route(t.FullName)
            contracts.ForEach(Sub(c) sh.AddServiceEndpoint(c, config.CreateBinding(), address, listenAt))
            sh.Open()
            addresses.Add(address)
        Next
        sharing.Start()
        Return addresses
    End Function

End Module
