' Forms the root of add-in input settings, adding per-property optimization settings,
' assembly-mapping names and copying on top of the base abstract type. Save writes the base XML
' and, when any optimization setting exists, appends an Optimizations element holding each one.
' Load reads the base XML and then rebuilds the dictionary from that element. The dictionary and
' the mapping names are created lazily, so the existence checks read the backing fields directly
' and do not create them.
Imports garleDor.Interfaces

Namespace Addin
<Serializable()> _
   <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
   <System.Runtime.InteropServices.ComVisible(True)> _
 Public Class InputSuperBase
    Inherits Abstracts.SuperBaseAbstract
    Implements garleDor.Interfaces.IDataFormDisplayImagePerForm
    Implements garleDor.Interfaces.IMapAssemblyReference
    Implements garleDor.Interfaces.ISupportOptimizations

    ''' <summary>
    ''' The base reports no errors by returning Nothing; subclasses override this to check their
    ''' inputs against a market condition.
    ''' </summary>
    Overridable Function Validate(ByVal s As Abstracts.MarketCondition) As Abstracts.Errors
        Return Nothing
    End Function

    Public Overrides Function Save() As System.Xml.Linq.XElement
        Dim X As System.Xml.Linq.XElement = MyBase.Save()

        If OptimizationsExist() Then
            Dim XOptimized As System.Xml.Linq.XElement = Abstracts.SuperSubBaseAbstract.CreateNewByName("Optimizations")
            For Each R As KeyValuePair(Of String, Abstracts.OptimizationSetting) In _Optimizations
                XOptimized.Add(R.Value.Save())
            Next
            X.Add(XOptimized)
        End If

        Return X
    End Function
    Public Overrides Sub Load(ByVal e As System.Xml.Linq.XElement)
        MyBase.Load(e)

        ' When the saved XML has no Optimizations element, the current dictionary is left as it is
        ' rather than cleared.
        If e.Element("Optimizations") Is Nothing = False Then
            Optimizations.Clear()

            For Each E2 In e.Element("Optimizations").Elements
                Dim setting As Abstracts.OptimizationSetting = Abstracts.SuperSubBaseAbstract.CreateObjectInstance(E2)
                ' Keys come from each setting's PropertyName; two saved settings with the same
                ' name make Dictionary.Add throw an ArgumentException.
                Optimizations.Add(setting.PropertyName, setting)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the backing field, so asking the question does not create an empty dictionary.
    ''' </summary>
    Function OptimizationsExist() As Boolean Implements garleDor.Interfaces.ISupportOptimizations.OptimizationsExist
        If _Optimizations Is Nothing Then Return False
        Return _Optimizations.Count > 0
    End Function

    Private _MappedAssemblyReferenceDLL As String
    <System.ComponentModel.Bindable(False)> _
   <System.ComponentModel.Browsable(False)> _
   Property MappedAssemblyReferenceDLL As String Implements garleDor.Interfaces.IMapAssemblyReference.MappedAssemblyReferenceDLL
        Get
            ' Computed from this instance on the first read and cached; later reads return the
            ' stored name.
            If _MappedAssemblyReferenceDLL = Nothing Then
                _MappedAssemblyReferenceDLL = Abstracts.CommonShared.GetAssemblyRefDLLName(Me)
            End If

            Return _MappedAssemblyReferenceDLL
        End Get
        Set(value As String)

        End Set
    End Property

    Private _MappedAssemblyReferenceTypeName As String
    <System.ComponentModel.Bindable(False)> _
   <System.ComponentModel.Browsable(False)> _
   Property MappedAssemblyReferenceTypeName As String Implements garleDor.Interfaces.IMapAssemblyReference.MappedAssemblyReferenceTypeName
        Get
            If _MappedAssemblyReferenceTypeName = Nothing Then
                _MappedAssemblyReferenceTypeName = Abstracts.CommonShared.GetAssemblyRefTypeName(Me)
            End If

            Return _MappedAssemblyReferenceTypeName
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Copies go through CopyUsingXML rather than a member-wise clone.
    ''' </summary>
    Public Overrides Function Copy() As Object
        Return Me.CopyUsingXML
    End Function

    Private _Optimizations As Dictionary(Of String, Abstracts.OptimizationSetting)
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Optimizations As Dictionary(Of String, Abstracts.OptimizationSetting) Implements garleDor.Interfaces.ISupportOptimizations.Optimizations
        Get
            If _Optimizations Is Nothing Then _Optimizations = New Dictionary(Of String, Abstracts.OptimizationSetting)

            Return _Optimizations
        End Get
    End Property

    ''' <summary>
    ''' Returns False without creating the dictionary when none exists yet.
    ''' </summary>
    Function OptimizationExist(ByVal key As String) As Boolean Implements garleDor.Interfaces.ISupportOptimizations.OptimizationExist
        If _Optimizations Is Nothing Then Return False
        Return _Optimizations.ContainsKey(key)
    End Function

    Overridable Function GetImageDisplayDetailsPerForm(_UNUSED_ClassInfoForAddin As AddinClassInfo) As Abstracts.ImageDisplayDetails Implements IDataFormDisplayImagePerForm.GetImageDisplayDetailsPerForm
        Return Nothing
    End Function
End Class
End Namespace
