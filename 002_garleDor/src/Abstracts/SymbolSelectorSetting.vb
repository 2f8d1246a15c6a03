Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports System.ServiceModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports garleDor.Addin

Namespace Abstracts
<Serializable()>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class SymbolSelectorSetting
    Inherits SuperBaseAbstract

    Private _Enabled As Boolean

    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' TypeOf on Nothing is False, so the filter falls back to First both when Input is unset and
    ''' when it is some other InputBase subtype.
    ''' </summary>
    Public ReadOnly Property Filter As garleDor.Addin.SymbolSelectorInput.EnumFinalSymbolSelectionFilterType
        Get
            If TypeOf Input Is SymbolSelectorInput Then
                Return CType(Input, SymbolSelectorInput).Filter
            End If
            Return SymbolSelectorInput.EnumFinalSymbolSelectionFilterType.First
        End Get
    End Property

    ''' <summary>
    ''' The three Avoid flags start as True, so a new setting skips a symbol that is already queued,
    ''' held as a position or pending, unless a caller clears the flag.
    ''' </summary>
    Private _AvoidOrdersInQueueWithSameSymbol As Boolean = True
    Public Property AvoidOrdersInQueueWithSameSymbol As Boolean
        Get
            Return _AvoidOrdersInQueueWithSameSymbol
        End Get
        Set(value As Boolean)
            _AvoidOrdersInQueueWithSameSymbol = value
        End Set
    End Property
    Private _AvoidOrderPositionsWithSameSymbol As Boolean = True
    Public Property AvoidOrderPositionsWithSameSymbol As Boolean
        Get
            Return _AvoidOrderPositionsWithSameSymbol
        End Get
        Set(value As Boolean)
            _AvoidOrderPositionsWithSameSymbol = value
        End Set
    End Property
    Private _AvoidOrderPendingWithSameSymbol As Boolean = True
    Public Property AvoidOrderPendingWithSameSymbol As Boolean
        Get
            Return _AvoidOrderPendingWithSameSymbol
        End Get
        Set(value As Boolean)
            _AvoidOrderPendingWithSameSymbol = value
        End Set
    End Property

    Private _ApplySymbolDirectly As Boolean
    Public Property ApplySymbolDirectly As Boolean
        Get
            Return _ApplySymbolDirectly
        End Get
        Set(value As Boolean)
            _ApplySymbolDirectly = value
        End Set
    End Property
    Private _DirectQuote As Quote
    Public Property DirectQuote As Quote
        Get
            Return _DirectQuote
        End Get
        Set(value As Quote)
            _DirectQuote = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when selection is enabled and no symbol is applied directly; for example,
    ''' Enabled True and ApplySymbolDirectly False gives True, while ApplySymbolDirectly True gives
    ''' False whatever Enabled holds.
    ''' </summary>
    Public Function HasSymbolsToProccess() As Boolean
        Return Not ApplySymbolDirectly AndAlso Enabled
    End Function

    Private _Addin As AddinClassInfo
    Public Property Addin As AddinClassInfo
        Get
            Return _Addin
        End Get
        Set(value As AddinClassInfo)
            _Addin = value
            ' NotifyChange is called twice, first with the property name and then with no
            ' argument.
            NotifyChange("Addin")
            NotifyChange()
        End Set
    End Property

    Private _Input As InputBase
    Public Property Input As InputBase
        Get
            Return _Input
        End Get
        Set(value As InputBase)
            _Input = value
            NotifyChange("Input")
            NotifyChange()
        End Set
    End Property

    ''' <summary>
    ''' The base element is built first; Addin and Input are added under their keys only when set,
    ''' so an unset one is left out of the saved element rather than written as empty.
    ''' </summary>
    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save()
        If _Addin IsNot Nothing Then
            _Addin.SaveToByKey(e, "Addin")
        End If
        If _Input IsNot Nothing Then
            _Input.SaveToByKey(e, "Input")
        End If
        Return e
    End Function

    ''' <summary>
    ''' Fields are set directly instead of through the properties, so loading raises no change
    ''' notifications.
    ''' </summary>
    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        _Addin = CType(CreateObjectInstance("Addin", e), AddinClassInfo)
        ' Input is reset to a plain InputBase first, so an element without an Input key yields a
        ' default input instead of keeping the old one.
        _Input = New InputBase
        If CommonShared.KeyExist(e, "Input") Then
            ' The saved input is the first child of the Input element, and its two mapping
            ' attributes name the assembly and type to create before that object loads its own
            ' values from the same node.
            Dim n As XElement = CType(e.Element("Input").FirstNode, XElement)
            _Input = CType(CreateObjectInstance(n.Attribute("MappedAssemblyReferenceDLL").Value, n.Attribute("MappedAssemblyReferenceTypeName").Value), InputBase)
            _Input.Load(n)
        End If
    End Sub
End Class
End Namespace
