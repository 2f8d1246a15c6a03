' Holds WCF service settings and turns them into a System.ServiceModel Binding.
' LinxServiceConfigurationBase stores the host, metadata-get flags, size limits, a connection cap
' and the binding type; GetProtocol maps that type to a URI scheme, and CreateBinding builds the
' matching binding and copies the limits onto it. ServiceHostConfiguration adds host-side settings
' on top. Set the properties first: each CreateBinding call builds a new binding from the values
' current at that moment, so later changes do not reach bindings already created.
Imports System
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.String
Imports garleDor.Linx.API.Configuration
Imports GSObservable
Namespace Linx.API.Configuration
''' <summary>
''' Data holder containing details for the Configuration of a service.
''' Creating a separate class here to assist in casting and recasting the config object to accomodate polymorphic configuration declarations.
''' </summary>
<Serializable()>
Public Class LinxServiceConfigurationBase
    Inherits garleDor.Abstracts.BaseAbstract

    Public Enum EnumBindingType
        BasicHttp
        BasicHttps
        NetTcpBinding
    End Enum

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Default is host plus port, with no scheme in front.
    ''' </summary>
    Private _Host As String = "localhost:9000"
    Public Property Host As String
        Get
            Return Me._Host
        End Get
        Set(value As String)
            Me._Host = value
        End Set
    End Property

    Private _HttpGetEnabled As Boolean
    Public Property HttpGetEnabled() As Boolean
        Get
            Return Me._HttpGetEnabled
        End Get
        Set(value As Boolean)
            Me._HttpGetEnabled = value
        End Set
    End Property

    Private _HttpsGetEnabled As Boolean
    Public Property HttpsGetEnabled() As Boolean
        Get
            Return Me._HttpsGetEnabled
        End Get
        Set(value As Boolean)
            Me._HttpsGetEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' 2,097,152 is 2 × 1024 × 1024, i.e. 2 MiB, the starting value for the buffer pool, buffer and
    ''' received-message limits.
    ''' </summary>
    Const DefaultSizes As Integer = 2097152 '2,097,152 bytes

    Private _MaxBufferPoolSize As Integer = DefaultSizes
    ''' <summary>
    ''' Parameterless use gives an untitled, expandable separator that is not shown below.
    ''' </summary>
    <Attributes.FormSeparator()>
    Public Property MaxBufferPoolSize() As Integer
        Get
            Return Me._MaxBufferPoolSize
        End Get
        Set(value As Integer)
            Me._MaxBufferPoolSize = value
        End Set
    End Property

    Private _MaxBufferSize As Integer = DefaultSizes
    Public Property MaxBufferSize() As Integer
        Get
            Return Me._MaxBufferSize
        End Get
        Set(value As Integer)
            Me._MaxBufferSize = value
        End Set
    End Property

    ''' <summary>
    ''' Applied only by the NetTcpBinding branch of CreateBinding.
    ''' </summary>
    Private _MaxConnections As Integer = 25
    Public Property MaxConnections() As Integer
        Get
            Return Me._MaxConnections
        End Get
        Set(value As Integer)
            Me._MaxConnections = value
        End Set
    End Property

    Private _MaxReceivedMessageSize As Integer = DefaultSizes
    Public Property MaxReceivedMessageSize() As Integer
        Get
            Return Me._MaxReceivedMessageSize
        End Get
        Set(value As Integer)
            Me._MaxReceivedMessageSize = value
        End Set
    End Property

    ''' <summary>
    ''' New configurations default to TCP, so GetProtocol returns "net.tcp" until BindingType is
    ''' changed.
    ''' </summary>
    Private _BindingType As EnumBindingType = LinxServiceConfigurationBase.EnumBindingType.NetTcpBinding
    Public Property BindingType() As EnumBindingType
        Get
            Return Me._BindingType
        End Get
        Set(value As EnumBindingType)
            Me._BindingType = value
        End Set
    End Property

    Public Function GetProtocol() As String
        Return GetProtocol(BindingType)
    End Function

    ''' <summary>
    ''' Shared so a scheme can be looked up without an instance; Case Else covers BasicHttp, giving
    ''' "http".
    ''' </summary>
    Public Shared Function GetProtocol(e As EnumBindingType) As String
        Select Case e
            Case EnumBindingType.BasicHttps
                Return "https"
            Case EnumBindingType.NetTcpBinding
                Return "net.tcp"
            Case Else
                Return "http"
        End Select
    End Function

    ''' <summary>
    ''' Builds from the instance's current BindingType; each call returns a new, separate binding.
    ''' </summary>
    Public Function CreateBinding() As Binding
        Return CreateBinding(BindingType)
    End Function

    ''' <summary>
    ''' Only NetTcpBinding gets a TCP binding. BasicHttp and BasicHttps both produce a
    ''' BasicHttpBinding, where MaxConnections is not applied; BasicHttps's has transport security
    ''' for its https address.
    ''' </summary>
    Public Function CreateBinding(e As EnumBindingType) As Binding
        If e = EnumBindingType.NetTcpBinding Then
            ' Assigning to the function name sets the return value, so the lines after configure
            ' the object that is returned.
            CreateBinding = New NetTcpBinding
            Dim tBinding As NetTcpBinding = CType(CreateBinding, NetTcpBinding)
            tBinding.MaxBufferPoolSize = MaxBufferPoolSize
            tBinding.MaxBufferSize = MaxBufferSize
            tBinding.MaxConnections = MaxConnections
            tBinding.MaxReceivedMessageSize = MaxReceivedMessageSize
            ' An object travels as its saved XML in one attribute, longer than the default quotas.
            tBinding.ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max
        Else
            ' BasicHttps sets Transport security, which requires an https address; BasicHttp sends
            ' without security.
            CreateBinding = New BasicHttpBinding(If(e = EnumBindingType.BasicHttps, BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))
            Dim tBinding As BasicHttpBinding = CType(CreateBinding, BasicHttpBinding)
            tBinding.MaxBufferPoolSize = MaxBufferPoolSize
            ' BasicHttpBinding in its default buffered transfer mode rejects a MaxBufferSize
            ' different from MaxReceivedMessageSize, so these two settings should stay equal; both
            ' start at DefaultSizes.
            tBinding.MaxBufferSize = MaxBufferSize
            tBinding.MaxReceivedMessageSize = MaxReceivedMessageSize
            ' Lifted to the maximum here as well, so both transports accept the same large XML.
            tBinding.ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max
        End If
    End Function

End Class

''' <summary>
''' Data holder containing details for the Configuration of a ServiceHost
''' </summary>
<Serializable()>
Public NotInheritable Class ServiceHostConfiguration
    Inherits LinxServiceConfigurationBase

    ''' <summary>
    ''' Untyped holder; nothing in this class reads or constrains it.
    ''' </summary>
    Private _Master As Object

    Public Property Master() As Object
        Get
            Return Me._Master
        End Get
        Set(value As Object)
            Me._Master = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, unlike the other Boolean settings in these two classes, which start False.
    ''' </summary>
    Private _IncludeExceptionDetailInFaults As Boolean = True
    Public Property IncludeExceptionDetailInFaults() As Boolean
        Get
            Return Me._IncludeExceptionDetailInFaults
        End Get
        Set(value As Boolean)
            Me._IncludeExceptionDetailInFaults = value
        End Set
    End Property

    Private _AllowServiceDiscovery As Boolean = False
    Public Property AllowServiceDiscovery() As Boolean
        Get
            Return _AllowServiceDiscovery
        End Get
        Set(value As Boolean)
            _AllowServiceDiscovery = value
        End Set
    End Property

End Class

End Namespace
