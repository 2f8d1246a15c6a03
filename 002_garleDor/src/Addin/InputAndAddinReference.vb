' Pairs an add-in class description with its settings input and saves both to XML under the
' element names "Addin" and "Settings". Load reads each part inside its own Try, so a bad add-in
' part does not stop the settings from loading. Copy is an XML round trip through Save and Load.
' The displayed Title is computed from the add-in title and the input subtitle, and a change to
' the subtitle raises a Title change notification.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports garleDor.Abstracts
Imports garleDor.Linx.Services


Namespace Addin

<Serializable()>
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class InputAndAddinReference ' is used instead of InputBase
    Inherits garleDor.Abstracts.BaseAbstract

    Public Addin As New AddinClassInfo()
    ''' <summary>
    ''' WithEvents attaches SettingsChange to whichever input is assigned, and detaches it from the
    ''' previous one.
    ''' </summary>
    Private WithEvents _Input As InputBase
    Public Property Input As InputBase
        Get
            Return _Input
        End Get
        Set(value As InputBase)
            _Input = value
        End Set
    End Property
    Public Property AddinSolution As Object
    Public Property Visible As Boolean

    ''' <summary>
    ''' The getter is derived rather than stored: an add-in title "Trend" and subtitle "5m" give
    ''' "Trend 5m", and with no input just "Trend".
    ''' </summary>
    Public Property Title As String
        Get
            If Input Is Nothing Then
                Return Addin.Title
            Else
                Return Addin.Title & " " & Input.SubTitle
            End If
        End Get
        Set(value As String)
            _Title = value
            NotifyChange("Title")
            UpdateTitle()
        End Set
    End Property
    Private _Title As String = "Untitled"
    Public Sub New(ByVal e As System.Xml.Linq.XElement)
        Load(e)
    End Sub
    Public Sub New()

    End Sub
    Public Sub New(ByVal a As AddinClassInfo) ' This one copies into this class the AddinClass.
        Addin = a
        UpdateTitle()
    End Sub

    Public Overrides Function Save() As XElement
        Dim e As XElement = MyBase.Save
        If Addin IsNot Nothing Then Addin.SaveToByKey(e, "Addin")
        If Input IsNot Nothing Then Input.SaveToByKey(e, "Settings")
        Return e
    End Function
    ''' <summary>
    ''' Failures in either part are swallowed, and the title notification is still raised at the
    ''' end.
    ''' </summary>
    Public Overrides Sub Load(e As XElement)
        MyBase.Load(e)
        Try
            Addin.LoadByKey(e, "Addin")
            If Addin IsNot Nothing Then UpdateTitle()
        Catch
        End Try
        Try
            If e.Element("Settings") IsNot Nothing Then
                ' Builds the settings input from the mapped assembly reference stored under
                ' "Settings".
                Input = MarketCondition.CreateObjectInstanceFromMappedAssemblyReference("Settings", e)
            End If
        Catch
        End Try

        UpdateTitle()
    End Sub
    Private Sub SettingsChange() Handles _Input.OnSubTitleChange
        UpdateTitle()
    End Sub
    Public Sub UpdateTitle()
        NotifyChange("Title")
    End Sub

    Public Overrides Function Copy() As Object
        Return CopyUsingXML()
    End Function


    ''' <summary>
    ''' Adds an error when there is no input, copies the input's own errors when it is invalid, and
    ''' for a valid indicator input also requires a formula variable name.
    ''' </summary>
    Public Function IsValidForFormulaUse() As Boolean
        ApplyRules()
        Errors.Clear()

        If Me.Input Is Nothing Then
            Errors.Add("There are no formula input.")

        ElseIf Me.Input.IsValid = False Then
            Errors.Add(Me.Input.Errors)
        Else
            ' then it is otherwise valid, but for being used in a formula we must use this.
            If TypeOf Me.Input Is InputIndicatorBase Then
                If CType(Me.Input, InputIndicatorBase)._Formula_Variable = Nothing Then
                    Errors.Add("Variable name missing.")
                End If
            End If

        End If

        Return Errors.HasErrors = False
    End Function

    Public Function IsPopulated() As Boolean
        ' Both an add-in identifier and an input must be present.
        Return Me.Addin.UniqueGUID <> Nothing AndAlso Me.Input IsNot Nothing
    End Function

End Class
End Namespace
