' Hosts a box add-in input whose settings form is built dynamically: the header's editable
' properties and a list of property mappings are turned into extra form fields, with each mapping
' bound to its own source object. Mappings are added, updated and removed through the
' extension-map methods and are persisted by Save and Load under the "h" and "m" elements. When
' the form asks for fields, each mapping is resolved and checked through events the host handles.
' Mappings that fail either check are marked, disposed and dropped. Free-form settings live in a
' string dictionary that round-trips through Settings_1 as XML.
Imports garleDor.FontAwesome.WPF
Imports garleDor.Desktop
Imports garleDor.Interfaces
Imports garleDor.Abstracts
Imports garleDor.Data

Namespace Addin
<Serializable,
      System.Runtime.InteropServices.ComVisible(True),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class BoxInput
    Inherits InputBase
    Implements IDisposable
    Implements IDataFormGenerateMultipleProperties
    Implements IDataFormAlternateDataBindingSource
    Implements IRequestFormRedraw
    Implements Interfaces.IHandlePropertyExtensionMapRequest
    Implements Interfaces.IChildPropertyMappingRequest
    Implements Interfaces.IRequestPropertyMappingReferenceValidateOfExistence
    Implements Interfaces.IGenerateDataFormDisplayRules

    Public Sub New()
        ' VB runs the field initializers before the constructor body, so InnerDynamicSettings
        ' already exists here, and the binding source wraps that same dictionary used by
        ' Settings_1.
        InnerBindingSource = New Data.GenericSettingsBindingSource(InnerDynamicSettings)
    End Sub

    Public Function PublishBox(PATH As String) As Response.GenericResponse(Of Boolean)
        Return New Response.GenericResponse(Of Boolean)
    End Function


    <Attributes.HideFormMember()>
    Public Overrides Property Symbol As String

    Public Enum EnumBoxAddinType
        BlackBox
        BlueBox
        GreenBox
        GrayBox
        ClearBox
    End Enum

    Public Enum EnumEditMode
        Run_Time
        Design_Time
        Not_Licensed = 99
    End Enum


    ''' <summary>
    ''' The setter replaces any value other than Run_Time with Run_Time, and the field starts at
    ''' Run_Time as the enum's zero member, so Mode always reads Run_Time.
    ''' </summary>
    <Attributes.FormDisplayTrigger()>
    Public Property Mode As EnumEditMode
        Get
            Return _Mode
        End Get
        Set(ByVal value As EnumEditMode)
            'FOR SECURITY
            If Not IsRunTimeMode(value) Then
                value = EnumEditMode.Run_Time
            End If
            _Mode = value
        End Set
    End Property
    Private _Mode As EnumEditMode

    Private Function IsRunTimeMode(mode As EnumEditMode) As Boolean
        Return mode = EnumEditMode.Run_Time
    End Function

    Public Overridable ReadOnly Property Behavior As BoxBehavior
        Get
            Return _Behavior
        End Get
    End Property
    Private _Behavior As New BoxBehavior

    ''' <summary>
    ''' True for every box type except ClearBox.
    ''' </summary>
    Public Function RequiresContentProtectionServices() As Boolean
        Return _Behavior.BoxAddinType <> EnumBoxAddinType.ClearBox
    End Function

    <Attributes.DataFormGenerateMulitpleProperties()>
    Public Property Header As BoxHeaderInfo = New BoxHeaderInfo()

    ''' <summary>
    ''' Only mappings not marked for removal are written, and the "m" element is left out entirely
    ''' when none remain.
    ''' </summary>
    Public Overrides Function Save() As XElement
        Dim e = MyBase.Save()
        e.SaveToByKey("h", Header.Save)

        If MappedProperties.Any(Function(m) Not m.MarkedForRemoval) Then
            Dim mElm = CreateNewByName("m")
            MappedProperties.ForEach(
                Sub(p)
                    If Not p.MarkedForRemoval Then
                        mElm.Add(p.Save())

                    End If
                End Sub)
            e.Add(mElm)
        End If
        Return e
    End Function

    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        ' Clearing first keeps repeated loads from stacking duplicate mappings; if there is no "m"
        ' element the list stays empty.
        MappedProperties.Clear()
        Header.LoadByKey(e, "h")

        If e.Element("m") IsNot Nothing Then
            For Each xE In e.Element("m").Elements
                MappedProperties.Add(New PropertyMappingReference(xE))
            Next
        End If

    End Sub

    Public Event OnChildPropertyMappingRequest(p As PropertyMappingReference) Implements IChildPropertyMappingRequest.OnChildPropertyMappingRequest
    Public Event OnRequestPropertyMappingReferenceValidateOfExistence(m As PropertyMappingReference, ByRef Exists As Boolean) Implements IRequestPropertyMappingReferenceValidateOfExistence.OnRequestPropertyMappingReferenceValidateOfExistence


    Public Event OnRequestFormRedraw(Sender As Object) Implements IRequestFormRedraw.OnRequestFormRedraw

    ''' <summary>
    ''' Each entry becomes a child element named by its key, e.g. {"a":"1"} gives
    ''' &lt;root&gt;&lt;a&gt;1&lt;/a&gt;&lt;/root&gt;. Keys must therefore be valid XML names, or
    ''' XElement throws.
    ''' </summary>
    Private Function Serialize(settings As Dictionary(Of String, String)) As String

        Dim xDoc = New XDocument
        Dim xRoot = New XElement("root")
        Dim xE As XElement
        For Each s In settings
            xE = New XElement(s.Key)
            xE.Value = s.Value
            xRoot.Add(xE)
        Next
        xDoc.Add(xRoot)
        Return xDoc.ToString()
    End Function

    Private Sub Deserialize(settings As Dictionary(Of String, String), serialized As String)
        ' VB string comparison treats Nothing and "" alike, so both leave the existing settings
        ' untouched instead of clearing them.
        If serialized <> Nothing Then
            settings.Clear()
            Dim readerSettings = New Xml.XmlReaderSettings

            readerSettings.IgnoreWhitespace = True
            ' The first node is cast to XElement, so the input must start with its root element.
            ' Because of the Item assignment, a repeated key keeps the last value.
            Dim eRoot As XElement = CType(XDocument.Load(Xml.XmlReader.Create(New IO.StringReader(serialized), readerSettings)).FirstNode, XElement)

            For Each xE As XElement In eRoot.Elements
                settings.Item(xE.Name.LocalName) = xE.Value
            Next
        End If
    End Sub

    <Attributes.DataFormGenerateMulitpleProperties(),
        Attributes.HideSettingFromAddinAutoTitleDisplay(),
        Attributes.FormCustomControl(Attributes.FormCustomControlAttribute.EnumCustomControl.CheckBox),
        Attributes.FormSeparator(
            "Property Mappings")>
    Public Property Settings_1 As String
        Get
            Return Serialize(InnerDynamicSettings)
        End Get
        Set(value As String)
            Deserialize(InnerDynamicSettings, value)
        End Set
    End Property
    Private InnerDynamicSettings As New Dictionary(Of String, String)
    Private InnerBindingSource As Data.GenericSettingsBindingSource

    <Attributes.HideFormMember()>
    Public ReadOnly Property MappedProperties As New List(Of PropertyMappingReference)

    ''' <summary>
    ''' The form calls this for each property carrying the multiple-properties attribute. "Header"
    ''' expands into Header's read/write properties only in Design_Time. "Settings_1" expands into
    ''' one field per live mapping in Run_Time.
    ''' </summary>
    Public Function GenerateMultipleProperties(p As Reflection.PropertyInfo) As List(Of PropertyInfoShell) Implements IDataFormGenerateMultipleProperties.GenerateMultipleProperties
        Dim result = New List(Of PropertyInfoShell)

        Select Case p.Name
            Case "Header"
                If Mode = EnumEditMode.Design_Time Then
                    For Each xP In Header.GetType.GetProperties()
                        If CanReadWrite(xP) Then
                            result.Add(CType(xP, PropertyInfoShell))
                        End If
                    Next
                End If

            Case "Settings_1"

                If IsRunTimeMode(Mode) Then

                    ' First pass: a mapping with no resolved property, or an unnamed one, asks the
                    ' host to fill it in. It is marked for removal if it still has no property
                    ' afterwards. Handler exceptions are swallowed.
                    For Each xM In MappedProperties
                        If xM.Property Is Nothing OrElse xM.Property.Name = Nothing Then
                            Try
                                RaiseEvent OnChildPropertyMappingRequest(xM)

                            Catch ex As Exception

                            End Try

                            If xM.Property Is Nothing Then
                                xM.MarkForRemoval()
                            End If
                        End If
                    Next

                    ' Grouped mappings are reduced to the first unmarked one per type and group
                    ' key. Example: A and B share type T and group g, C has no group; the result
                    ' is A and C. Marked mappings pass through, because the If yields True, so
                    ' they can be revived below.
                    Dim childProperties = (From M As PropertyMappingReference In MappedProperties
                                 Where If(M.HasGroupedMappingKey AndAlso Not M.MarkedForRemoval,
                                          M Is MappedProperties.FirstOrDefault(Function(d) d.IsMatchByTypeGroupKey(M.TypeName, M.GroupedMappingKey) AndAlso Not d.MarkedForRemoval),
                                          True)).ToList

                    For Each xM In childProperties

                        ' Second pass: the host is asked again when the source object is missing.
                        If xM.Property Is Nothing OrElse xM.Property.SourceObject Is Nothing Then
                            Try

                                RaiseEvent OnChildPropertyMappingRequest(xM)

                            Catch ex As Exception

                            End Try
                        End If


                        If xM.Property IsNot Nothing Then

                            Try
                                Dim exists As Boolean
                                ' The host sets exists by reference. An existing mapping is
                                ' unmarked and shown; otherwise it is marked. If the handler
                                ' throws, the mapping is neither shown nor marked.
                                RaiseEvent OnRequestPropertyMappingReferenceValidateOfExistence(xM, exists)

                                If exists Then
                                    xM.MarkedForRemoval = False
                                    result.Add(New PropertyInfoShell(xM))
                                Else
                                    xM.MarkForRemoval()
                                End If

                            Catch

                            End Try
                        Else
                            xM.MarkForRemoval()
                        End If
                    Next
                    ' Marked mappings are disposed before removal, so nothing removed here is left
                    ' undisposed.
                    MappedProperties.ForEach(Sub(p1)
                                                 If p1.MarkedForRemoval Then
                                                     p1.Dispose()
                                                 End If
                                             End Sub)
                    MappedProperties.RemoveAll(Function(p1) p1.MarkedForRemoval)
                End If


        End Select
        Return result
    End Function

    Public Function GetAlternateDataBindingSource(p As Reflection.PropertyInfo) As Object _
        Implements IDataFormAlternateDataBindingSource.GetAlternateDataBindingSource

        ' Mapping fields bind to the mapped object; every other field binds to this input itself.
        If TypeOf p Is PropertyInfoShell Then
            Return CType(p, PropertyInfoShell).SourceObject
        End If

        Return Me
    End Function

    Public Function GetDataFormDisplayRules(PropertyName As String) As Rules.DataFormDisplayRule Implements IGenerateDataFormDisplayRules.GetDataFormDisplayRules
        Return New Rules.DataFormDisplayRule
    End Function
    ''' <summary>
    ''' Overridable hooks that allow removal and addition of mapping references by default.
    ''' </summary>
    Public Overridable ReadOnly Property ValidatePropertyMappingReferenceRemove As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property ValidatePropertyMappingReferenceAdd As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Matches by name and type only, so a mapping from a different source with the same name and
    ''' type still counts.
    ''' </summary>
    Public Function MappingExist(p As PropertyInfoShell) As Boolean

        Return MappedProperties.Where(Function(m) m.IsMatchByNameAndType(p)).Any

    End Function

    Public Sub UpdatePropertyMappingReference(r As PropertyMappingReference)
        Try

            If r IsNot Nothing Then
                If MappedProperties.Where(Function(m) m.IsTheSame(r)).Any Then
                    ' Copies in the opposite direction from AddProperty: the stored mapping's data
                    ' is copied into r. Any exception is swallowed.
                    r.CopyFrom(MappedProperties.FirstOrDefault(Function(m) m.IsTheSame(r)))
                End If

            End If
        Catch
        End Try
    End Sub
    Public Overridable Sub AddProperty(r As PropertyMappingReference) Implements IHandlePropertyExtensionMapRequest.AddProperty
        Try
            ' An existing equivalent mapping is updated from r and r itself is not stored.
            ' Otherwise r is appended, whether or not it has a group key.
            If MappedProperties.Where(Function(m) m.IsTheSame(r)).Any Then
                MappedProperties.FirstOrDefault(Function(m) m.IsTheSame(r))?.CopyFrom(r)
            Else
                If r.HasGroupedMappingKey Then
                    MappedProperties.Add(r)

                Else
                    MappedProperties.Add(r)
                End If

            End If

        Catch
        End Try
    End Sub

    Public Sub RemoveAllProperty(r As PropertyMappingReference) Implements IHandlePropertyExtensionMapRequest.RemoveAllProperty

        If MappedProperties.Any(Function(m) m.IsTheSame(r)) Then

            Try
                ' The group key is looked up before removal, because GetGroupKey searches
                ' MappedProperties. With a key, every mapping of r's type in that group goes too;
                ' with none, only r's equivalents do.
                Dim groupKey = If(r.Property IsNot Nothing, GetGroupKey(r.Property), Nothing)

                MappedProperties.RemoveAll(Function(m) m.IsTheSame(r) OrElse m.IsMatchByTypeGroupKey(r.TypeName, groupKey))


            Catch

            End Try
            Try
                ' Redraw is requested only when something matched, and handler errors are ignored.
                RaiseEvent OnRequestFormRedraw(Me)
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Unlike RemoveAllProperty, this leaves other members of r's group in place.
    ''' </summary>
    Public Overridable Sub RemoveProperty(r As PropertyMappingReference) Implements IHandlePropertyExtensionMapRequest.RemoveProperty
        If MappedProperties.Any(Function(m) m.IsTheSame(r)) Then

            Try
                MappedProperties.RemoveAll(Function(m) m.IsTheSame(r))
            Catch
            End Try
            Try
                RaiseEvent OnRequestFormRedraw(Me)
            Catch
            End Try

        End If
    End Sub


    ''' <summary>
    ''' Returns every mapping sharing p's group key, whatever its type, or an empty list when p
    ''' belongs to no group.
    ''' </summary>
    Public Function GetGroupedMappings(p As PropertyInfoShell) As List(Of PropertyMappingReference)
        Dim groupKey = GetGroupKey(p)
        If groupKey = Nothing Then
            Return New List(Of PropertyMappingReference)
        End If

        Return MappedProperties.Where(Function(o) groupKey = o.GroupedMappingKey).ToList
    End Function

    Private Function GetGroupKey(shell As PropertyInfoShell) As String
        ' Takes the key of the first grouped mapping matching p by name and type, and also by
        ' source GUID and name. It yields Nothing when there is no match.
        Return MappedProperties.FirstOrDefault(Function(n) n.HasGroupedMappingKey AndAlso n.IsMatchByNameAndType(shell) AndAlso n.IsMatchTypeByGUIDAndName(shell.SourceGUID, shell.Name))?.GroupedMappingKey
    End Function

    Public Function RequiresMultiSourceMapping(p As PropertyInfoShell) As Boolean
        ' Under VB comparison an empty key counts the same as Nothing, so only a non-empty key
        ' makes this True.
        Return GetGroupKey(p) <> Nothing
    End Function

    Private disposedValue As Boolean

    ''' <summary>
    ''' _MappedProperties is the auto-property's backing field. Each mapping and the header are
    ''' disposed only on the first call with disposing True, and the flag is set even when disposing
    ''' is False.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _MappedProperties IsNot Nothing Then
                    For Each mapping In _MappedProperties
                        mapping.Dispose()
                    Next
                    _MappedProperties.Clear()
                End If
                Header.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Overrides Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    Public Overridable Function GetPropertyInfoForCustomDatabinding(SourceObject As Object, PropertyName As String) As Reflection.PropertyInfo Implements IDataFormAlternateDataBindingSource.GetPropertyInfoForCustomDatabinding
        Return Nothing
    End Function

    Public Sub SetPropertyValue(PropertyName As String, Value As Object) Implements IDataFormAlternateDataBindingSource.SetPropertyValue
    End Sub
End Class
End Namespace
