' Base class for add-in inputs: it holds weighting settings, the connection, symbol, order and
' session state, and gives overridable defaults that subclasses can replace.
' GetPropertyExtensionOutputValueList offers the First_Value and Last_Value keys, and
' GetPropertyExtensionOutputValue reads one of those keys from an output object and returns a
' single number. GetAutoInputTitleFromObjectProperties builds a short title by reflecting over the
' public properties of the runtime type. It writes either lettered value pairs or fills a caller's
' template. Save and Load extend the base XML with an optional Session element, and ConnectFrom
' copies the shared connection state from another input.
Imports garleDor.Abstracts
Imports garleDor.Collections
Imports garleDor.Interfaces
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Windows.Media
Imports garleDor.Response
Imports garleDor.Attributes
Imports System.Text
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Addin
<ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
<Serializable>
Public Class InputBase
    Inherits InputSuperBase
    Implements IDisposable, garleDor.Interfaces.IScriptingAddInConnection, ISupportStrategyWeighting, IQuoteSymbol

    ''' <summary>
    ''' Defaults to one. HideSettingFromAddinAutoTitleDisplay on this property and the next one
    ''' keeps both out of the title built by GetAutoInputTitleFromObjectProperties.
    ''' </summary>
    <Display(Name:="Weighting", Order:=-1001)>
    <ReservedHiddenUntilShown>
    <StrategyWeightingProperty>
    <HideSettingFromAddinAutoTitleDisplay>
    Public Property Addin_Weighting As Decimal = Decimal.One Implements ISupportStrategyWeighting.Addin_Weighting
    <ReservedHiddenUntilShown>
    <StrategyWeightingProperty>
    <HideSettingFromAddinAutoTitleDisplay>
    <Display(Name:="Weighting", Order:=-1000)>
    Public Property Addin_Weighting_Behavior As EnumAddin_Weighting_Behavior Implements ISupportStrategyWeighting.Addin_Weighting_Behavior

    <HideFormMember>
    <Browsable(False)>
    Public StrategyID As String
    Private _garleDor As AddInConnection
    ''' <summary>
    ''' Used for master-child relation SHOULD be solved in the app and retrieved from the application.
    ''' </summary>
    <Browsable(False)>
    Public Property garleDor As AddInConnection
        Get
            Return _garleDor
        End Get
        Set(value As AddInConnection)
            _garleDor = value
        End Set
    End Property
    Public Enum EnumRequestHint
        Only_Last_Data_Item_Required
        All_Data_Required
    End Enum
    Public RequestHint As EnumRequestHint
    Public Overridable Function IgnoreProcessingChildStrategies() As Boolean
        Return False
    End Function
    Public Overridable Function SupportsPropertyExtensionOutputValuefeatures() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Default key list: one entry per generic key, with the enum name as Key and the same name
    ''' with underscores turned to spaces as Title, e.g. First_Value gets the title 'First Value'.
    ''' These keys are the strings that GetPropertyExtensionOutputValue parses.
    ''' </summary>
    Public Overridable Function GetPropertyExtensionOutputValueList() As List(Of PropertyExtensionOutputValueItem)
        Dim result As New List(Of PropertyExtensionOutputValueItem) From {New PropertyExtensionOutputValueItem}
        With result.Last
            .Title = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value.ToString.Replace("_", " ")
            .Key = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value.ToString
            .Description = ""
        End With

        result.Add(New PropertyExtensionOutputValueItem)
        With result.Last
            .Title = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value.ToString.Replace("_", " ")
            .Key = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value.ToString
            .Description = ""
        End With
        Return result
    End Function


    Public Enum EnumPropertyExtensionContext
        None
        PropertyExtensionRequest
    End Enum
    Public PropertyExtensionContext As EnumPropertyExtensionContext

    ''' <summary>
    ''' Turns an output into one number. It stops early with an error when the output reports no
    ''' data; otherwise the runtime type of o picks how the value is read. Any exception while
    ''' reading goes into Errors instead of propagating. An output of none of the handled types
    ''' comes back with no data and no error.
    ''' </summary>
    Public Overridable Function GetPropertyExtensionOutputValue(e As IPropertyExtensionOutputValueInputType, o As OutputTechnicalBase) As GenericResponse(Of Double)
        Dim result As New GenericResponse(Of Double)
        If Not o.HasData Then
            result.Errors.Add("Not data")
            Return result
        End If

        Try
            If TypeOf o Is StrategyUtilityOutput Then
                Dim utilityOutput = DirectCast(o, StrategyUtilityOutput)
                ' Only the first item is read, and it must be a key/value pair; the requested key
                ' plays no part for this output type.
                If Not (utilityOutput.Items.Any AndAlso TypeOf (utilityOutput.Items(0)) Is StrategyUtilityItemKeyValuePair) Then
                    result.Errors.Add("StrategyUtilityOutput only supports StrategyUtilityItemKeyValuePair")
                Else
                    result.Data = DirectCast(utilityOutput.Items(0), StrategyUtilityItemKeyValuePair).Value
                End If
                Return result
            End If


            If TypeOf o Is TechnicalOutput Then
                Dim pKey As New PropertyExtensionOutputValueItem.EnumGenericReusableKeys
                Try
                    ' Parsing ignores case, so 'first_value' selects First_Value. A Nothing or
                    ' unparsable key such as 'Middle' falls back to Last_Value. A numeric string
                    ' parses to that number, and a value that matches neither case leaves Data
                    ' unassigned.
                    pKey = [Enum].Parse(pKey.GetType, e.Output_Value_Key, True)
                Catch
                    pKey = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                End Try
                Select Case pKey
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value
                        ' Only the series at index 0 is used; First_Value and Last_Value take the
                        ' first and last item of that series.
                        result.Data = CDbl(DirectCast(o, TechnicalOutput).Data(0).Data.First.Value)
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                        result.Data = CDbl(DirectCast(o, TechnicalOutput).Data(0).Data.Last.Value)
                End Select
                Return result
            End If

            ' Same key handling as the branch above, but the values come straight from the
            ' output's own Data list.
            If TypeOf o Is PriceLevelOutput Then
                Dim pKey As New PropertyExtensionOutputValueItem.EnumGenericReusableKeys
                Try
                    pKey = [Enum].Parse(pKey.GetType, e.Output_Value_Key, True)
                Catch
                    pKey = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                End Try
                Select Case pKey
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value
                        result.Data = CDbl(DirectCast(o, PriceLevelOutput).Data.First.Value)
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                        result.Data = CDbl(DirectCast(o, PriceLevelOutput).Data.Last.Value)
                End Select
                Return result
            End If
            ' SignalOutput.HasData requires a non-empty Data list, so First and Last find an item
            ' here. This branch has no early return and reaches the final Return.
            If TypeOf o Is SignalOutput Then
                Dim pKey As New PropertyExtensionOutputValueItem.EnumGenericReusableKeys
                Try
                    pKey = [Enum].Parse(pKey.GetType, e.Output_Value_Key, True)
                Catch
                    pKey = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                End Try
                Select Case pKey
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value
                        result.Data = CDbl(DirectCast(o, SignalOutput).Data.First.Value)
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                        result.Data = CDbl(DirectCast(o, SignalOutput).Data.Last.Value)
                End Select
            End If
            If TypeOf o Is CandleStickPatternOutput Then
                Dim pKey As New PropertyExtensionOutputValueItem.EnumGenericReusableKeys
                Try
                    pKey = [Enum].Parse(pKey.GetType, e.Output_Value_Key, True)
                Catch
                    pKey = PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                End Try
                Select Case pKey
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.First_Value
                        ' Candlestick patterns are read through the EndPoint value of the chosen
                        ' item.
                        result.Data = CDbl(DirectCast(o, CandleStickPatternOutput).Data.First.EndPoint.Value)
                    Case PropertyExtensionOutputValueItem.EnumGenericReusableKeys.Last_Value
                        result.Data = CDbl(DirectCast(o, CandleStickPatternOutput).Data.Last.EndPoint.Value)
                End Select
                Return result

            End If

        Catch ex As Exception
            ' For example, First or Last on an empty list, or a value that CDbl cannot convert, is
            ' recorded here.
            result.Errors.Add(ex)
        End Try

        Return result
    End Function


    Public Event OnSubTitleChange()
    <Browsable(False)>
    <Bindable(False)>
    Public Overridable ReadOnly Property SubTitle As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Default title: the reflection-based builder with no template.
    ''' </summary>
    Public Overridable Function GetAutoInputTitle() As String
        Return GetAutoInputTitleFromObjectProperties()

    End Function
    Public Function GetAutoInputTitleFromObjectProperties() As String
        Return GetAutoInputTitleFromObjectProperties(Nothing)
    End Function

    ''' <summary>
    ''' With no template, each shown non-empty value becomes 'letter(value) ', with letters a, b, c
    ''' in display order. For example, Period=14 and Type=Simple give 'a(14) b(Simple) '. With a
    ''' template, placeholders are replaced and the filled template is returned. An empty template
    ''' acts like Nothing, because VB compares an empty string equal to Nothing.
    ''' </summary>
    Public Function GetAutoInputTitleFromObjectProperties(StringFormat As String) As String
        Dim result As New StringBuilder
        Dim iAsc = 65
        ' Starts at -1 so that the first increment gives index 0, which is letter a.
        Dim iParameterCount% = -1
        Dim iColumn = 1
        Dim sValue$
        Dim sName$
        Dim properties = Me.GetType.GetProperties
        ' The checks run in a set order. Color and Pen types and the two hide attributes exclude a
        ' property outright. An explicit Bindable attribute then decides, a Display attribute
        ' includes the property, and any other property is shown only if CanReadWrite accepts it.
        ' A property whose checks throw is excluded.
        Dim shownProperties = properties.Where(Function(p)
                                                   Try
                                                       If (p.PropertyType.Name = "Color" OrElse p.PropertyType.Name = "Pen") Then
                                                           Return False
                                                       End If
                                                       If Attribute.IsDefined(p, GetType(HideSettingFromAddinAutoTitleDisplay), True) Then
                                                           Return False
                                                       End If
                                                       If Attribute.IsDefined(p, GetType(HideFormMemberAttribute), True) Then
                                                           Return False
                                                       End If
                                                       If Attribute.IsDefined(p, GetType(BindableAttribute), True) Then
                                                           Return DirectCast(Attribute.GetCustomAttribute(p, GetType(BindableAttribute), True), BindableAttribute).Bindable
                                                       End If
                                                       If Attribute.IsDefined(p, GetType(DisplayAttribute), True) Then
                                                           Return True
                                                       End If
                                                       Return SuperSubBaseAbstract.CanReadWrite(p)
                                                   Catch ex As Exception
                                                       Return False
                                                   End Try
                                               End Function).OrderBy(Function(a)
                                                                         ' Sorts by Display Order, using 1 when there is no
                                                                         ' Display attribute or no order. GetOrder is checked
                                                                         ' first because reading Order when it is unset
                                                                         ' throws. OrderBy is stable, so ties keep the order
                                                                         ' that GetProperties returned.
                                                                         Dim att = DirectCast(Attribute.GetCustomAttribute(a, GetType(DisplayAttribute), True), DisplayAttribute)
                                                                         If att IsNot Nothing Then
                                                                             Return If(Not att.GetOrder.HasValue, 1, att.Order)
                                                                         End If
                                                                         Return 1
                                                                     End Function).ToList
        shownProperties.ForEach(Sub(p)
                                    iParameterCount += 1
                                    sValue = ""
                                    Try
                                        If p.PropertyType.IsEnum Then
                                            ' Enum values are shown with underscores as spaces,
                                            ' e.g. Simple_Moving becomes 'Simple Moving'.
                                            sValue = p.GetValue(Me, Nothing).ToString.Replace("_", " ")
                                        Else
                                            ' Other values are converted to String by late-bound
                                            ' conversion. A value that cannot convert throws into
                                            ' the empty Catch, which leaves sValue empty so
                                            ' nothing is written, although its index has already
                                            ' been counted.
                                            sValue = p.GetValue(Me, Nothing)
                                        End If
                                        ' Nothing and empty strings both compare equal to Nothing,
                                        ' so the index steps back and the next shown value reuses
                                        ' this letter.
                                        If sValue = Nothing Then
                                            iParameterCount -= 1
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' Keeps the index within A to Z (65 to 90), so after z the
                                    ' letters restart at a, doubled. An empty value leaves the
                                    ' counter where it stepped back to.
                                    If sValue <> Nothing AndAlso (iParameterCount + iAsc < 65 OrElse iParameterCount + iAsc > 90) Then
                                        ' Worked case: the 27th shown value reaches index 26, and
                                        ' 26+65 = 91 > 90, so iColumn becomes 2 and the index
                                        ' resets to 0, which names it 'aa'. Later values continue
                                        ' as 'bb', 'cc'.
                                        If iParameterCount + iAsc > 90 Then
                                            iColumn += 1
                                        End If
                                        iParameterCount = 0

                                    End If
                                    If sValue <> Nothing Then
                                        If StringFormat = Nothing Then
                                            ' StrDup repeats the letter iColumn times before
                                            ' lowercasing.
                                            sName = StrDup(iColumn, Convert.ToChar(iParameterCount + iAsc)).ToLower
                                            result.Append($"{sName}({sValue}) ")
                                        Else
                                            Dim att = DirectCast(Attribute.GetCustomAttribute(p, GetType(DisplayAttribute), True), DisplayAttribute)
                                            ' A placeholder can be the letter index, the property
                                            ' name with underscores as spaces, the raw property
                                            ' name, or the Display name. For example, 'MA
                                            ' {Period}' with Period=14 becomes 'MA 14'. The index
                                            ' is the same one that resets, so after 26 values {0}
                                            ' matches again.
                                            StringFormat = StringFormat.Replace("{" & iParameterCount & "}", sValue).Replace("{" & p.Name.Replace("_", " ") & "}", sValue).Replace("{" & p.Name & "}", sValue)
                                            If att IsNot Nothing AndAlso Not String.IsNullOrEmpty(att.Name) Then
                                                StringFormat = StringFormat.Replace("{" & att.Name & "}", sValue)
                                            End If

                                        End If
                                    End If
                                End Sub)
        ' Underscores left anywhere in the filled template, including in the caller's own text,
        ' become spaces.
        If Not String.IsNullOrEmpty(StringFormat) Then
            Return StringFormat.Replace("_", " ")
        Else
            Return result.ToString
        End If
    End Function
    <Browsable(False)>
    <DisplayAttribute(Description:="Specifies instrument's symbol. If left empty the symbol will be used from associated order, chart, etc.")>
    <OptimizationDenied>
    <HidesAtChartConfiguration>
    Public Overridable Property Symbol As String Implements IQuoteSymbol.Symbol
    <Browsable(False)>
    <HideFormMember>
    <HideDatabaseField>
    <OptimizationDenied>
    <HidesAtChartConfiguration>
    Public Property AssociatedOrderInfo As OrderProxy
    ''' <summary>
    ''' Created on first read through the property, so the getter never returns Nothing.
    ''' </summary>
    Private _Session As Session
    <Browsable(False)>
    Public Property Session As Session
        Get
            If _Session Is Nothing Then
                _Session = New Session
            End If
            Return _Session
        End Get
        Set(value As Session)
            _Session = value
        End Set
    End Property
    Public Overrides Function Save() As Xml.Linq.XElement
        Dim p = MyBase.Save
        ' Reads the field, not the property, so saving never creates an empty Session; a session
        ' without data adds no element.
        If _Session IsNot Nothing AndAlso _Session.HasData Then
            _Session.SaveToByKey(p, "Session")
        End If
        Return p
    End Function
    Public Overrides Sub Load(e As Xml.Linq.XElement)
        MyBase.Load(e)
        ' Loads only when the element written by Save exists. Going through the property creates a
        ' Session first if there is none.
        If e.Elements("Session").Any Then
            Session.LoadByKey(e, "Session")
        End If
    End Sub

    Public Overridable Function GetIcon(a As AddinClassInfo) As ImageSource
        Dim result As ImageSource
        Try
            ' Any failure to resolve or convert the icon path yields Nothing instead of an
            ' exception.
            result = New ImageSourceConverter().ConvertFromString(GetIconPath(a))
        Catch ex As Exception
            result = Nothing
        End Try
        Return result
    End Function
    Public Overridable Function GetIconPath(a As AddinClassInfo) As String
        ' Uses the assembly of the runtime type, so a subclass in another assembly resolves the
        ' file named by GetIconName from that assembly's Resources/Icons folder.
        Return String.Format("pack://application:,,,/" & System.Reflection.Assembly.GetAssembly(Me.GetType).GetName.Name & ";component/Resources/Icons/{0}", GetIconName(a))
    End Function
    Public Overridable Function GetIconName(a As AddinClassInfo) As String
        ' With a Nothing argument the null-conditional gives Nothing, and the concatenation yields
        ' just '.png'.
        Return a?.AddinType.ToString & ".png"
    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

    ''' <summary>
    ''' Only another InputBase is accepted; any other argument, and any exception during the copy,
    ''' is ignored. The data source context is passed to CopyFrom on this input's own context rather
    ''' than assigned. Reading other.Session creates a session on the source if it had none, and
    ''' both inputs then hold that same Session instance.
    ''' </summary>
    Public Sub ConnectFrom(e As Object) Implements IScriptingAddInConnection.ConnectFrom
        Try
            If TypeOf e Is InputBase Then
                Dim other As InputBase
                other = DirectCast(e, InputBase)
                Me.garleDor = other.garleDor
                MyBase.DataSourceContext.CopyFrom(other.DataSourceContext)
                Me.AssociatedOrderInfo = other.AssociatedOrderInfo
                Me.Session = other.Session
                other = Nothing
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
