' Pairs a Key and a Title with a MarketCondition held as Strategy, and saves and loads them as XML
' through the base class. Save appends the strategy under a "Strategy" child via SaveToByKey when
' one is set. Load rebuilds it from the first node inside that child, so Strategy stays Nothing
' when the element is absent.
Imports System
Imports System.ServiceModel
Imports System.Web
Imports System.IO.Packaging
Imports System.Xml.Linq
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports dranovia.Extensions

Imports garleDor.Abstracts

Namespace Abstracts

<Serializable()> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class MarketConditionSettingReference
    Inherits BaseAbstract

    Sub New(key As String, Title As String, c As MarketCondition)
        Me.Key = key
        Me.Title = Title
        Me.Strategy = c
    End Sub

    ''' <summary>
    ''' Delegates entirely to Load, which reads the base fields before the strategy.
    ''' </summary>
    Sub New(e As XElement)
        Load(e)
    End Sub
    Sub New()

    End Sub

    Private _Strategy As MarketCondition
    Public Property Strategy As MarketCondition
        Get
            Return _Strategy
        End Get
        Set(value As MarketCondition)
            _Strategy = value
        End Set
    End Property

    Private _Title As String
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Private _Key As String
    Public Property Key As String
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property

    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        If Not e.Element("Strategy") Is Nothing Then
            ' Builds a fresh MarketCondition from the child's first node rather than loading into
            ' an existing one, so any prior Strategy is replaced.
            Me.Strategy = New MarketCondition(e.Element("Strategy").FirstNode)
        End If
    End Sub

    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save
        If Me.Strategy IsNot Nothing Then Me.Strategy.SaveToByKey(e, "Strategy")
        Return e
    End Function

    Private _marketCondition As MarketCondition


End Class

End Namespace
