Option Explicit On
Imports System.Collections.ObjectModel
Imports System.Reflection

Namespace Abstracts
''' <summary>
''' The primary base class for many objects
''' Contains the primary serialization routing.
''' The save method stores every Property in the element
''' in which no serialization parameter is annoted
''' by the AttributeSerializeComplex.
''' If annoted than the lower group object is also serialized
''' which contains all the properties of the object defined
''' as well.
''' </summary>
''' <remarks></remarks>
<Serializable, System.Runtime.InteropServices.ComVisible(True),
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class SuperSubBaseAbstract
    Implements ComponentModel.INotifyPropertyChanged
    Implements Interfaces.ISupportExtendedVoiceMessage
    Implements Interfaces.IGetValueByName
    Implements Interfaces.ISaveLoad

    Implements Xml.Serialization.IXmlSerializable

    ''' <summary>
    ''' A public parameterless constructor is required by Clone and CreateLoadableInstance.
    ''' </summary>
    Public Sub New()


    End Sub

    Public Sub SaveToByKey(e As XElement, key As String)
        ' The saved element is wrapped under an element named key, which LoadByKey and
        ' GetLoadByKey read back through FirstNode.
        SaveToByKey(e, key, Save)

    End Sub
    Public Shared Sub SaveToByKey(e As XElement, key As String, data As XElement)
        Dim o As XElement = CreateNewByName(key)
        o.Add(data)
        e.Add(o)
    End Sub
    ''' <summary>
    ''' Provides a code for validating potentially conflicting values
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub ApplyRules()

    End Sub

    ''' <summary>
    ''' Provides central notification api to all listeners as an interface.
    ''' The interface provides direct binding with WPF for updating never having to recompile the code
    ''' <example>
    ''' <remarks>
    '''             Private _Message As String
    '''  Public Property Message() As String
    '''     Get
    '''         Return Me._Message
    '''     End Get
    '''     Set(ByVal value As String)
    '''         'perform any validation here
    '''         Me.ApplyRules()
    '''         Me._Message = value
    '''             'wire-up to changes happening on Command
    '''         NotifyChange("Message")
    '''     End Set
    ''' End Property
    ''' </remarks>
    ''' <code>
    ''' <Binding.....></Binding>
    ''' where binding points to the property in the example above
    ''' 
    ''' </code>
    ''' <remarks>See example above</remarks>
    ''' </example>
    ''' <remarks></remarks>
    Public Overridable Sub NotifyChange(propertyName As String)
        ' An exception from one handler stops the rest of the invocation list and is swallowed, so
        ' later listeners are not called.
        Try
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))

        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub NotifyChange()
        Try
            ' The event is raised with the literal property name "None".
            NotifyChange("None")

        Catch

        End Try

    End Sub
    ''' <summary>
    ''' A Copy command must associated with serialization routinges
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CopyFrom(e As SuperSubBaseAbstract)
        ' Only what e.Save writes is transferred. Properties it skips keep their current values on
        ' this instance.
        Load(e.Save)
    End Sub
    Public Overridable Function GetDefaultColumns() As List(Of String)
        Dim g As Dictionary(Of String, String)
        g = GetMembersAndDisplay()
        If g Is Nothing Then Return Nothing
        Return g.Keys.ToList()
    End Function
    Public Overridable Function IsValid() As Boolean
        Return True

    End Function

    <NonSerialized>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged


    Private _SupressNotifyChange As Boolean
    Public Function GetStringFormat(p As PropertyInfo) As String
        Return GetStringFormat(Me, p)
    End Function
    Public Function GetStringFormat(o As Object, p As PropertyInfo) As String

        Try

            ' Returns DataFormatString, which can be Nothing when the attribute is present but its
            ' format is unset. Returns "" when the attribute is missing.
            If p IsNot Nothing AndAlso Attribute.IsDefined(p, GetType(ComponentModel.DataAnnotations.DisplayFormatAttribute)) Then
                Return CType(Attribute.GetCustomAttribute(p, GetType(ComponentModel.DataAnnotations.DisplayFormatAttribute)), ComponentModel.DataAnnotations.DisplayFormatAttribute).DataFormatString
            End If
        Catch
        End Try

        Return ""

    End Function

    Public Function GetPropertyInfo(MemberName As String) As PropertyInfo
        Return SuperSubBaseAbstract.GetPropertyInfo(Me, MemberName)
    End Function

    Public Shared Function GetPropertyInfo(o As Object, MemberName As String) As PropertyInfo
        ' IgnoreCase lets XML names match property names regardless of case. GetProperty throws
        ' AmbiguousMatchException when more than one public property matches the name.
        Return o.GetType().GetProperty(MemberName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.FlattenHierarchy)
    End Function
    ''' <summary>
    ''' Will create an instance of an object that is persisted as metadata in the schema element. All children object must
    ''' have a default parameterless constructor
    ''' </summary>
    ''' <param name="Key">In the example below the key is VideoSaveFormat or can be at any level in a returned elementtree if necessary</param>
    ''' <param name="e">The main metadata content that has a key member value and represents a complex object
    ''' inside the element structure
    ''' if element collection containing child elements are necessary to process, aka collection one should implement these container cases
    ''' on a per case basis</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <example>
    '''Dim v As VideoSaveFormat = CType(SuperSubBaseAbstract.CreateObjectInstance("VideoSaveFormat", e), VideoSaveFormat)
    '''</example>
    Public Shared Function CreateObjectInstance(Key As String, e As XElement) As Object
        ' Expects the layout <Key><TypeFullName .../></Key>, as written by SaveToByKey. The first
        ' node under Key must be that element, because a leading comment or text node makes the
        ' cast throw.
        Dim KeyElement As XElement = e.Element(Key)
        If KeyElement IsNot Nothing Then
            Dim o As Object = CreateLoadableInstance(CType(KeyElement.FirstNode, XElement).Name.LocalName)
            If o IsNot Nothing Then
                ' This is a late-bound call resolved at run time. CreateLoadableInstance only
                ' returns ISaveLoad types, so a Load method exists.
                o.Load(CType(KeyElement.FirstNode, XElement))
            End If
            Return o
        End If
        Return Nothing
    End Function

    Public Shared Function CreateObjectInstance(ManifestModuleName As String, ByVal TypeName As String) As Object
        Try
            Dim FoundAssembly As Reflection.Assembly
            ' Matching is by module file name, such as "Name.dll", and only among assemblies
            ' already loaded in this AppDomain. An unmatched module or type returns Nothing.
            FoundAssembly = (From p As Reflection.Assembly In System.AppDomain.CurrentDomain.GetAssemblies() Where p.ManifestModule.Name = ManifestModuleName).FirstOrDefault
            Return FoundAssembly.CreateInstance(TypeName)
        Catch
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' the element Name contains the class and namespace in which it is to be initialized and then loaded 
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateObjectInstance(e As XElement) As Object
        'This would be the element name and namespace combined
        Dim o As Object = CreateLoadableInstance(e.Name.LocalName)
        If o IsNot Nothing Then
            o.Load(e)
        End If
        Return o

    End Function

    Private Shared Function CreateLoadableInstance(typeName As String) As Object
        ' The type name must be the full namespace-qualified name. This assembly is searched
        ' first, then the entry assembly, which can be Nothing in some hosts.
        Dim t As Type = Reflection.Assembly.GetExecutingAssembly.GetType(typeName, False)
        If t Is Nothing AndAlso Reflection.Assembly.GetEntryAssembly IsNot Nothing Then
            t = Reflection.Assembly.GetEntryAssembly.GetType(typeName, False)
        End If
        ' Only non-abstract ISaveLoad types are created. Any other name read from XML yields
        ' Nothing. Activator needs a public parameterless constructor.
        If t Is Nothing OrElse t.IsAbstract OrElse Not GetType(Interfaces.ISaveLoad).IsAssignableFrom(t) Then Return Nothing
        Return Activator.CreateInstance(t)
    End Function
    Public Shared Function CreateObjectInstance(e As String) As Object
        'will first try the executing assembly
        If Not Reflection.Assembly.GetExecutingAssembly.GetType(e, False) Is Nothing Then
            Return Reflection.Assembly.GetExecutingAssembly.CreateInstance(e)
        ElseIf Reflection.Assembly.GetEntryAssembly IsNot Nothing AndAlso Not Reflection.Assembly.GetEntryAssembly.GetType(e, False) Is Nothing Then
            Return Reflection.Assembly.GetEntryAssembly.CreateInstance(e)
        Else
            ' GetCallingAssembly is the assembly that called this method. CreateInstance returns
            ' Nothing if the type is not there either.
            Return Reflection.Assembly.GetCallingAssembly.CreateInstance(e)
        End If
    End Function
    ''' <summary>
    ''' Inherited objects if publicly designed would NOT need to have this method UNLESS adding additional Implementation method code.
    ''' This method is designed only to be used by calling Load with the object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object
        ' This returns a new default instance of the same runtime type, not a copy of any values.
        ' The type needs a public parameterless constructor.
        Return Me.GetType.Assembly.CreateInstance(Me.GetType.FullName)

    End Function
    Public Function CopyUsingXML() As Object
        ' The copy holds only what Save writes. Every other property keeps its constructor
        ' default.
        Dim s As Object = Clone()
        CType(s, SuperSubBaseAbstract).Load(Save())
        Return s
    End Function

    Public Shared Function CopyUsingBinary(source As Object) As Object
        Using memoryStream As New IO.MemoryStream()

            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            ' The whole object graph must be marked Serializable, otherwise Serialize throws.
            ' PropertyChanged is NonSerialized, so listeners are not copied.
            formatter.Serialize(memoryStream, source)

            ' The stream must be rewound before Deserialize, which otherwise starts at the end of
            ' the data.
            memoryStream.Position = 0

            Return formatter.Deserialize(memoryStream)

        End Using
    End Function

    ''' <summary>
    ''' The preferred method is using binary serialization NOT support on the native collections.Use the XML copy
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CopyUsingBinary() As Object
        Try
            ' Any failure here, such as a member that cannot be serialized, falls back to the XML
            ' copy.
            Return CopyUsingBinary(Me)
        Catch
            Return CopyUsingXML()
        End Try
    End Function
    ''' <summary>
    ''' The preferred method for copy is XML copy. Serialization of native collections is not supported.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Copy() As Object
        Return CopyUsingXML()
    End Function
    Public Function GetPropertyDisplayName(MemberName As String) As String
        Return SuperSubBaseAbstract.GetPropertyDisplayName(Me, MemberName)
    End Function
    Public Shared Function GetPropertyDisplayName(o As Object, MemberName As String) As String
        Return GetPropertyDisplayName(o, GetPropertyInfo(o, MemberName))
    End Function

    Public Function GetPropertyDisplayName(p As PropertyInfo) As String
        Return GetPropertyDisplayName(Me, p)
    End Function
    Public Shared Function GetPropertyDisplayName(o As Object, p As PropertyInfo) As String

        If p IsNot Nothing Then
            Try
                Dim Display As ComponentModel.DataAnnotations.DisplayAttribute
                Dim strValue As String = Nothing

                ' The display name is DisplayAttribute.Name when it is set and non-empty,
                ' otherwise the property name. Nothing is returned only when p is Nothing or the
                ' lookup throws.
                If Attribute.IsDefined(p, GetType(ComponentModel.DataAnnotations.DisplayAttribute)) Then
                    Display = CType(Attribute.GetCustomAttribute(p, GetType(ComponentModel.DataAnnotations.DisplayAttribute)), ComponentModel.DataAnnotations.DisplayAttribute)
                    strValue = Display.Name
                End If
                If String.IsNullOrEmpty(strValue) Then
                    strValue = p.Name
                End If
                Return strValue

            Catch
            End Try
        End If
        Return Nothing

    End Function

    Public Function GetPropertyDisplayAttribute(o As Object, p As PropertyInfo) As ComponentModel.DataAnnotations.DisplayAttribute

        If p IsNot Nothing Then
            Try


                If Attribute.IsDefined(p, GetType(ComponentModel.DataAnnotations.DisplayAttribute)) Then
                    Return CType(Attribute.GetCustomAttribute(p, GetType(ComponentModel.DataAnnotations.DisplayAttribute)), ComponentModel.DataAnnotations.DisplayAttribute)
                Else
                    Return Nothing
                End If

            Catch
            End Try
        End If
        Return Nothing
    End Function

    Public Function GetPropertyDisplayAttribute(o As Object, MemberName As String) As ComponentModel.DataAnnotations.DisplayAttribute
        Return GetPropertyDisplayAttribute(o, GetPropertyInfo(o, MemberName))
    End Function
    Public Sub SetPropertyByName(MemberName As String, Value As Object)

        SetPropertyByName(Me, MemberName, Value)
    End Sub
    Public Sub SetPropertyByName(o As Object, MemberName As String, Value As Object)

        SetProperty(o, GetPropertyInfo(o, MemberName), Value)
    End Sub
    ''' <summary>
    ''' interface provided
    ''' </summary>
    ''' <param name="MemberName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetValueByName(MemberName As String) As Object Implements Interfaces.IGetValueByName.GetValueByName
        Return SuperSubBaseAbstract.GetValueByName(Me, MemberName)
    End Function
    ''' <summary>
    ''' This will get a property value as discovered by  name invoked on the object passed in;
    ''' However it is not typesafe and the PropertyInfo of the object instance
    ''' passed in does not correspond with the object instance passed in an error may occur.
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="MemberName">the name of the property to discover</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <example>
    ''' <remarks></remarks>
    ''' <code>
    '''Dim milliseconds As Long = CLng(GetValueByName(p, MemberName))
    ''' </code>
    ''' </example>
    Public Shared Function GetValueByName(o As Object, MemberName As String) As Object
        Return GetValue(o, GetPropertyInfo(o, MemberName))

    End Function
    Public Function GetValue(p As PropertyInfo) As Object
        Return SuperSubBaseAbstract.GetValue(Me, p)
    End Function
    ''' <summary>
    ''' Nothing is returned both for a Nothing value and for a getter that throws.
    ''' </summary>
    Public Shared Function GetValue(o As Object, p As PropertyInfo) As Object
        Try

            If p IsNot Nothing AndAlso o IsNot Nothing Then
                Return p.GetValue(o, Nothing)
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns a enum of all properties of the object that are of appropriate types
    ''' This is useful for selecting arguments for binding, and so forth
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMembersByType(ByVal s() As String) As ObservableCollection(Of PropertyInfo)
        ' Matching is on the short Type.Name, so Nullable properties, whose name is "Nullable`1",
        ' never match.
        Dim Members As New ObservableCollection(Of PropertyInfo)
        Dim p() As System.Reflection.PropertyInfo
        p = Me.GetType.GetProperties
        For Each Pd As System.Reflection.PropertyInfo In p

            If s.Contains(Pd.PropertyType.Name) Then
                Members.Add(Pd)
            End If
        Next
        Return Members
    End Function
    ''' <summary>
    ''' Returns whether the attribute Bindable 
    ''' True is default if missing or removed
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBindable(ByVal p As PropertyInfo) As Boolean
        If p Is Nothing Then Return False
        ' Inherited attributes count. A property without BindableAttribute is treated as bindable.
        If Attribute.IsDefined(p, GetType(ComponentModel.BindableAttribute), True) Then
            Return CType(Attribute.GetCustomAttribute(p, GetType(ComponentModel.BindableAttribute), True), ComponentModel.BindableAttribute).Bindable
        Else
            Return True
        End If
    End Function

    Public Function GetMembersAndDisplay() As Dictionary(Of String, String)

        Dim Members As New Dictionary(Of String, String)
        Dim p() As System.Reflection.PropertyInfo
        p = Me.GetType.GetProperties
        Dim strName As String
        For Each Pd As System.Reflection.PropertyInfo In p


            If IsBindable(Pd) Then

                strName = Me.GetPropertyDisplayName(Pd.Name)
                Members.Add(Pd.Name, strName)
            End If
        Next
        Return Members
    End Function
    ''' <summary>
    ''' Get all Numeric Types including Enums
    ''' Enumerations are numeric types
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNumericMembers() As ObservableCollection(Of PropertyInfo)
        ' Names are compared with Type.Name, so the effective set is Int16, Int32, Int64, Double
        ' and Decimal. Single, Byte and enums are not included.
        Return Me.GetMembersByType("Long,Double,Decimal,Int16,Int32,Int64,Integer,Decimal".Split(CChar(",")))
    End Function
    ''' <summary>
    ''' Looks at each child XElement name, retrieves the PropertyInfo ByName and if the property is contained
    ''' it will set its using value as a string
    ''' Best used for serialization to lists, properties, array, not to collections.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub LoadChildrenByValueAttribute(e As XElement)
        Me.LoadChildrenByValueAttribute(Me, e)
    End Sub
    Public Overridable Sub LoadChildren(e As XElement)
        Me.LoadChildren(Me, e)
    End Sub
    Public Overridable Sub LoadChildren(ByVal o As Object, e As XElement)
        If e IsNot Nothing AndAlso o IsNot Nothing Then
            For Each PProp As XElement In e.Elements
                ' XElement.Value is the concatenated text of all descendants.
                SetPropertyByName(o, PProp.Name.LocalName, PProp.Value)
            Next
        End If
    End Sub
    Public Overridable Sub LoadChildrenByValueAttribute(ByVal o As Object, e As XElement)
        If e IsNot Nothing AndAlso o IsNot Nothing Then
            For Each PProp As XElement In e.Elements
                ' Only elements with a Value attribute are applied. Other elements are skipped.
                Dim x As XAttribute = PProp.Attribute("Value")
                If x IsNot Nothing Then

                    SetPropertyByName(o, PProp.Name.LocalName, x.Value)
                End If
            Next
        End If
    End Sub
    Public Overridable Sub LoadByKey(e As XElement, Key As String)
        If e IsNot Nothing Then
            Dim  ChildElement As XElement= e.Element(Key)
            If ChildElement IsNot Nothing Then
                ' Uses the same Key and FirstNode layout as CreateObjectInstance(Key, e).
                Me.Load(CType(ChildElement.FirstNode, XElement))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns an Element at a given Key, or nothing
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLoadByKey(e As XElement, Key As String) As XElement
        If e Is Nothing Then Return Nothing
        Dim ChildElement As XElement = e.Element(Key)
        If ChildElement IsNot Nothing Then
            Return CType(ChildElement.FirstNode, XElement)
           
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads the object state from a file.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Function LoadFromFile(Path As String) As Boolean
        Try
            If IO.File.Exists(Path) Then
                ' LoadFromXMLPart swallows parse errors, so True means the file existed and was
                ' read, not that the load succeeded.
                Me.LoadFromXMLPart(IO.File.ReadAllText(Path))
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Allows serialization of an object to a string, usually for object copying or testing
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub LoadFromXMLPart(e As String, o As Object)

        Try
            ' Both Nothing and "" compare equal to Nothing here, so neither is parsed.
            If e <> Nothing Then
                Dim Doc As XDocument = XDocument.Load(New System.IO.StringReader(e))
                If Doc IsNot Nothing Then
                    If TypeOf (o) Is SuperSubBaseAbstract Then
                        ' The root element's name is not checked against the target's type.
                        ' SuperSubBaseAbstract targets use their own, possibly overridden, Load.
                        CType(o, SuperSubBaseAbstract).Load(CType(Doc.FirstNode, XElement))
                    Else
                        Load(CType(Doc.FirstNode, XElement), o)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
    Public Sub LoadFromXMLPart(e As String)
        LoadFromXMLPart(e, Me)
    End Sub
    Protected Overridable Sub ConvertEnum(o As Object, m As PropertyInfo, ByVal v As Object)
        Try


            ' Parsing ignores case and accepts either a member name or a numeric string such as
            ' "2". SaveShallow writes enums in the numeric form.
            m.SetValue(o, [Enum].Parse(m.PropertyType, CStr(v), True), Nothing)
        Catch
        End Try
    End Sub
    Public Sub SetProperty(m As PropertyInfo, ByVal v As Object)
        SetProperty(Me, m, v)
    End Sub

    Public Sub SetProperty(o As Object, m As PropertyInfo, ByVal v As Object)
        Try
            If m Is Nothing OrElse Not m.CanWrite Then Return
            If m.PropertyType.IsEnum Then
                If v Is Nothing Then Return
                ' "-" means no value, and the enum property keeps its current value.
                If v.ToString.Trim = "-" Then Return
                ConvertEnum(o, m, v)
                Return
            Else
                If "TimeSpan Color Pen DateTime".Contains(m.PropertyType.Name) Then
                    Select Case m.PropertyType.Name
                        Case "TimeSpan"
                            ' TimeSpan is stored as a tick count. For example, "600000000" ticks
                            ' is 60 seconds, at 10,000,000 ticks per second.
                            v = TimeSpan.FromTicks(CLng(v))
                        Case "Color"
                            v = Extensions.ColorHelper.FromSerialize(New System.Windows.Media.Color(), CStr(v))
                        Case "Pen"
                            v = Extensions.PenHelper.FromSerialize(New System.Windows.Media.Pen(), CStr(v))
                        Case "DateTime"
                            If String.IsNullOrEmpty(CStr(v)) Then
                                v = Nothing
                            Else
                                'This date incorrectly has EDT or EST attached to it for some reason, causing it to not convert
                                If v.ToString.Contains("EDT") Then
                                    ' The "EDT"/"EST" text is only stripped, not applied as an
                                    ' offset, so the rest of the string is parsed without any
                                    ' zone.
                                    v = v.ToString.Replace("EDT", "")
                                End If

                                If v.ToString.Contains("EST") Then

                                    v = v.ToString.Replace("EST", "")
                                End If


                                Dim FinalString As String = CStr(v)
                                Dim Milliseconds As Long = 0
                                ' Whole-number strings are read as milliseconds since 1970-01-01
                                ' UTC. For example, "86400000" gives 2 Jan 1970 00:00 UTC.
                                ' ToLocalTime treats the unspecified-kind value as UTC and shifts
                                ' it to local time.
                                If Long.TryParse(FinalString, Milliseconds) Then

                                    'Convert milliseconds since 1970 into a date
                                    Dim dtDateTime As New DateTime(1970, 1, 1, 0, 0, 0)
                                    dtDateTime = dtDateTime.AddMilliseconds(CDbl(v))
                                    v = dtDateTime.ToLocalTime()
                                Else
                                    ' CDate parses with the current culture. SaveShallow writes
                                    ' dates with the current culture too, so saved dates only
                                    ' round-trip under the same culture settings.
                                    v = CDate(v)
                                End If
                            End If
                        Case Else
                            ' Convert.ChangeType converts strings with the current culture, so
                            ' "1,5" becomes a Double differently per culture. A Nullable target
                            ' type throws, and the exception is caught.
                            v = Convert.ChangeType(v, m.PropertyType)
                    End Select
                Else
                    v = Convert.ChangeType(v, m.PropertyType)

                End If
            End If

            ' Any conversion or setter exception is swallowed here, so the property keeps its
            ' previous value and the caller is not told.
            m.SetValue(o, v, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    '' <summary>
    ''' Looks for a property with a name of the elementname and loads it
    ''' This method will not look for any other additional attributes
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Load(e As XElement, ByVal o As Object)
        Dim a As XAttribute
        Dim ElChild As XElement
        If e IsNot Nothing AndAlso o IsNot Nothing Then
            ' Each attribute maps to a property of the same name. Names with no matching writable
            ' property are ignored.
            For Each a In e.Attributes
                SetProperty(o, GetPropertyInfo(o, a.Name.LocalName), a.Value)
            Next
            ' Child elements are read only for objects implementing
            ' ISupportSerializationForComplexObjects. Each child has the form
            ' <PropertyName><TypeFullName/></PropertyName>, mirroring what SaveShallow writes for
            ' complex properties.
            If e.HasElements AndAlso Me.CanLoadComplexHierarchy(o) Then
                For Each ElChild In e.Elements
                    Try
                        SetProperty(o, GetPropertyInfo(o, ElChild.Name.LocalName), CreateObjectInstance(CType(ElChild.FirstNode, XElement)))
                    Catch ex As Exception
                    End Try
                Next

            End If
        End If
    End Sub

    Public Overridable Sub Load(e As XElement) Implements Interfaces.ISaveLoad.Load
        Load(e, Me)
    End Sub

    ''' <summary>
    ''' Creates a new XElement with the given name
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateNewByName(s As String) As XElement
        ' Nested type names such as Outer+Inner contain "+", which is not allowed in an XML name,
        ' so it is turned into ".". Generic type names still contain characters the XElement
        ' constructor rejects.
        Return New XElement(s.Replace("+", "."))

    End Function
    Public Shared Function CreateNewXElement(o As Object) As XElement
        Return CreateNewByName(o.GetType.FullName)
    End Function
    ''' <summary>
    ''' save a class whether property is marked as complex
    ''' or not as an element
    ''' with satellite attributes for each other data type
    ''' unmarked as complex
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Save() As XElement Implements Interfaces.ISaveLoad.Save
        Return Save(Me)
    End Function
    Public Function LoadAttribute(e As XElement, PropName As String, Optional ByVal DefaultValue As String = Nothing) As String
        Return LoadAttributeShared(e, PropName, DefaultValue)

    End Function
    Public Function GetXElementName() As String
        Return GetXElementName(Me)
    End Function

    Public Shared Function GetXElementName(o As Object) As String
        Return o.GetType.FullName.Replace("+", ".")

    End Function
    Public Shared Function LoadAttributeShared(e As XElement, PropName As String, Optional ByVal DefaultValue As String = Nothing) As String
        Dim Prop As XAttribute
        ' In Visual Basic, comparing a string to Nothing is also true for "", so an empty name
        ' returns the default.
        If e Is Nothing OrElse PropName = Nothing Then Return DefaultValue
        Prop = e.Attribute(PropName)
        If Prop Is Nothing Then
            Return DefaultValue
        Else
            Return Prop.Value
        End If
    End Function
    Public Shared Sub SaveAttributeShared(e As XElement, PropName As String, iValue As String)
        Try
            If e Is Nothing OrElse PropName = Nothing Then Return
            ' Nothing is stored as an empty attribute value.
            If iValue = Nothing Then iValue = ""
            Dim Prop As XAttribute = e.Attribute(PropName)
            If Prop Is Nothing Then
                e.Add(New XAttribute(PropName, iValue))
            Else
                Prop.Value = iValue
            End If

        Catch
        End Try
    End Sub
    Public Shared Sub SaveAttributeSharedWriteOnly(e As XElement, PropName As String, iValue As String)
        Try
            If e Is Nothing OrElse PropName = Nothing Then Return
            If iValue = Nothing Then iValue = ""
            ' This adds without checking for an existing attribute. A duplicate name throws inside
            ' the Try, so the existing attribute keeps its old value.
            e.Add(New XAttribute(PropName, iValue))
        Catch
        End Try
    End Sub
    Public Sub SaveAttribute(e As XElement, PropName As String, iValue As String)
        SuperSubBaseAbstract.SaveAttributeShared(e, PropName, iValue)

    End Sub
    ''' <summary>
    ''' Might be overridden to filter out those properties which cannot be serialized to strings.
    ''' Noted: Should not filter out those properties with the ValueAttributeSerialize as they can be serialized and deserialized as strings
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>

    Public Shared Function CanReadWrite(m As PropertyInfo) As Boolean
        ' Only readable, writable, non-indexed properties of value types, String, Color or Pen
        ' pass. For example, a List(Of T) property is excluded.
        Return m.CanWrite AndAlso m.CanRead AndAlso m.GetIndexParameters.Length = 0 AndAlso (Not m.PropertyType.IsClass OrElse "String,Color,Pen".Contains(m.PropertyType.Name))
    End Function
    ''' <summary>
    ''' Save the status of the control into an XElement noting
    ''' special serialization
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Save(o As Object) As XElement
        Return SaveShallow(o)
    End Function
    Public Overridable Function SaveShallow() As XElement
        Return SaveShallow(Me)
    End Function
    Public Overridable Function SaveShallow(o As Object) As XElement
        ' The root element is named after the runtime type's full name, which
        ' CreateLoadableInstance resolves again on load.
        Dim le As XElement = CreateNewByName(SuperSubBaseAbstract.GetXElementName(o))

        Dim st As String
        Dim SupportsComplex As Boolean = CanLoadComplexHierarchy(o)
        Dim IsComplex As Boolean
        For Each pInfo As System.Reflection.PropertyInfo In o.GetType.GetProperties()
            ' A property is complex only when the object supports complex hierarchies and the
            ' property type derives from this class and carries SerializeComplexObject.
            IsComplex = SupportsComplex AndAlso Me.IsComplex(pInfo)

            If (CanReadWrite(pInfo) AndAlso CanSerialize(pInfo)) OrElse IsComplex Then

                Try


                    If IsComplex Then
                        ' A complex property whose value is Nothing throws inside this Try, so it
                        ' is left out of the output.
                        le.Add(New XElement(pInfo.Name, CType(pInfo.GetValue(o, Nothing), SuperSubBaseAbstract).Save))
                    Else


                        If pInfo.PropertyType.IsEnum Then
                            ' Enums are saved as their integer value, and ConvertEnum parses that
                            ' number back on load.
                            st = CStr(CInt(pInfo.GetValue(o, Nothing)))
                        Else

                            Select Case pInfo.PropertyType.Name
                                Case "Color"
                                    st = Extensions.ColorHelper.Serialize(CType(pInfo.GetValue(o, Nothing), System.Windows.Media.Color))

                                Case "Pen"
                                    st = Extensions.PenHelper.Serialize(CType(pInfo.GetValue(o, Nothing), System.Windows.Media.Pen))
                                Case "TimeSpan"
                                    st = CType(pInfo.GetValue(o, Nothing), System.TimeSpan).Ticks.ToString()
                                Case "DateTime"
                                    ' Default DateTime.ToString is culture-dependent and drops
                                    ' fractional seconds, so milliseconds are lost on a save and
                                    ' reload.
                                    st = CDate(pInfo.GetValue(o, Nothing)).ToString()
                                Case Else
                                    st = CStr(pInfo.GetValue(o, Nothing))
                            End Select
                        End If
                        ' Nothing is written as an empty attribute, so Nothing and "" cannot be
                        ' told apart on load.
                        If st = Nothing Then st = ""
                        le.Add(New XAttribute(pInfo.Name, st))
                    End If
                Catch
                End Try
            End If
        Next
        Return le
    End Function
    Private Function IsComplex(p As System.Reflection.PropertyInfo) As Boolean
        Return p.PropertyType.IsSubclassOf(GetType(SuperSubBaseAbstract)) AndAlso Attribute.IsDefined(p, GetType(garleDor.Attributes.SerializeComplexObject))
    End Function
    Private Function CanLoadComplexHierarchy(o As Object) As Boolean
        Return TypeOf (o) Is Interfaces.ISupportSerializationForComplexObjects
    End Function
    Public Overridable Function CanSerialize(m As PropertyInfo) As Boolean
        Return True
    End Function
    <ComponentModel.Bindable(False), ComponentModel.Browsable(False)>
    Public ReadOnly Property GetDatabaseTableName As String
        Get
            Return Me.GetType.Name
        End Get

    End Property
#Region "Implement Simple Serialization mechanism used by WCF serialization and database"


    Public Function GetSchema() As Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return New Xml.Schema.XmlSchema()

    End Function

    Public Sub ReadXml(reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        ' The whole state is carried as XML text in the single attribute "D", the same attribute
        ' that WriteXml emits. The element is then read past, so the next content follows.
        LoadFromXMLPart(reader.GetAttribute("D"))
        reader.Skip()
    End Sub

    Public Sub WriteXml(writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        writer.WriteAttributeString("D", Save().ToString)
    End Sub
    Public Overridable Function GetExtendedVoiceMessage() As String Implements Interfaces.ISupportExtendedVoiceMessage.GetExtendedVoiceMessage
        Return Nothing
    End Function
#End Region

End Class
End Namespace
