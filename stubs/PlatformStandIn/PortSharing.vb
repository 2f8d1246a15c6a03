' Part of the garleDor platform stand-in. All Linx services share the one host:port of the
' configuration, as the platform's net.tcp port sharing allows; Mono's net.tcp listener takes its
' port whole, so each service listens on a loopback port of its own and this relay hands each
' connection to the service that the Via of its net.tcp preamble names.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks

Public Class PortSharing

    Private ReadOnly Listener As TcpListener
    Private ReadOnly Routes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' host:port as in LinxServiceConfigurationBase.Host; "localhost" listens on every address.
    ''' </summary>
    Public Sub New(host As String)
        Dim u As New Uri("net.tcp://" & host)
        Listener = New TcpListener(If(u.Host.ToLowerInvariant = "localhost", IPAddress.Any, Dns.GetHostAddresses(u.Host).First), u.Port)
    End Sub

    ''' <summary>
    ''' The loopback address that the service at the given path listens on.
    ''' </summary>
    Public Function Route(path As String) As Uri
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Routes(path) = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Return New Uri(String.Format("net.tcp://127.0.0.1:{0}/{1}", Routes(path), path))
    End Function

    Public Sub Start()
        Listener.Start()
        Task.Run(Async Function()
                     Do
                         Dim c = Await Listener.AcceptTcpClientAsync()
                         Dim ignored = Task.Run(Sub() Relay(c))
                     Loop
                 End Function)
    End Sub

    ''' <summary>
    ''' Reads the preamble up to its Via record (version, mode, via: [MC-NMF]), connects to that
    ''' service and from then on copies the bytes both ways.
    ''' </summary>
    Private Sub Relay(c As TcpClient)
        Try
            Dim s = c.GetStream()
            Dim head As New IO.MemoryStream
            Dim read = Function() As Integer
                           Dim b = s.ReadByte()
                           If b < 0 Then Throw New IO.EndOfStreamException()
                           head.WriteByte(CByte(b))
                           Return b
                       End Function
            For i = 1 To 6
                read()
            Next
            Dim length = 0, shift = 0, last As Integer
            Do
                last = read()
                length = length Or ((last And &H7F) << shift)
                shift += 7
            Loop While (last And &H80) <> 0
            Dim via(length - 1) As Byte
            For i = 0 To length - 1
                via(i) = CByte(read())
            Next
            Dim service As New TcpClient("127.0.0.1", Routes(New Uri(Text.Encoding.UTF8.GetString(via)).AbsolutePath.Trim("/"c)))
            Dim t = service.GetStream()
            t.Write(head.ToArray, 0, CInt(head.Length))
            Task.WhenAny(s.CopyToAsync(t), t.CopyToAsync(s)).ContinueWith(
                Sub(x)
                    c.Close()
                    service.Close()
                End Sub)
        Catch
            c.Close()
        End Try
    End Sub

End Class
