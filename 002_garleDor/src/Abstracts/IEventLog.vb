' Provides a common base for monitored records and a log entry built on it. BaseMonitoring holds
' the shared descriptive fields, stamps the creation time and a GUID key, and treats a record as
' valid only while it has a key. LogEvent adds a severity type and a counter. Both classes expose
' their values as a SystemStateReportItem tree for state reports.
Namespace Abstracts

    <Serializable(), System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public Class BaseMonitoring
        Inherits SuperSubBaseAbstract
        Implements garleDor.Interfaces.IReportSystemStateItem

        Public Enum EnumRecordStyle
            ''' <summary>
            '''  log everything
            ''' </summary>
            Log_All = 0
            ''' <summary>
            '''  validated unique key will determine if this has already been done
            ''' </summary>
            Log_Unique = 1
        End Enum

        ''' <summary>
        ''' Both base constructors set this to the construction time, and every LogEvent constructor
        ''' chains to one of them, so every record gets it.
        ''' </summary>
        Public Property Created As System.DateTime
        Public Property Title As String
        Public Property Message As String
        Public Property Category As String
        Public Property UniqueKey As String
        Public Property Source As String
        Public Property Style As EnumRecordStyle

        Public Sub New()
            Created = Now
            UniqueKey = Guid.NewGuid().ToString
        End Sub

        ''' <summary>
        ''' The GUID assigned first is replaced by eUniqueKey, so passing Nothing leaves the record
        ''' without a key and IsValid returns False.
        ''' </summary>
        Public Sub New(ByVal eTitle As String, ByVal eMessage As String, ByVal eCategory As String, ByVal eSource As String, ByVal eStyle As EnumRecordStyle, ByVal eUniqueKey As String)
            Created = Now
            UniqueKey = Guid.NewGuid().ToString
            Title = eTitle
            Source = eSource
            Category = eCategory
            Source = eSource
            Message = eMessage
            Style = eStyle
            UniqueKey = eUniqueKey
        End Sub

        Public Overrides Function IsValid() As Boolean
            ' VB string comparison treats Nothing and an empty string as equal, so both count as
            ' invalid.
            Return Me.UniqueKey <> vbNullString
        End Function

        ''' <summary>
        ''' Subclasses override this to add child items; the base only returns a bare node labelled
        ''' Item.
        ''' </summary>
        Public Overridable Function GetSystemStateReportItem() As SystemStateReportItem Implements Interfaces.IReportSystemStateItem.GetSystemStateReportItem
            Return New SystemStateReportItem("Item")
        End Function

    End Class

    ''' <summary>
    ''' Database Table that stores events happening during runtime of this application
    ''' </summary>
    <Serializable(), System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
    Public NotInheritable Class LogEvent
        Inherits BaseMonitoring

        Public Enum EnumLogType
            [Error]
            Warning
            Info
            Notification
        End Enum

        ''' <summary>
        ''' Used by Linx (WCF) and by loading from XML, which need a parameterless constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Chains to the parameterless base constructor, so this event keeps a generated GUID key.
        ''' The parameter names shadow the properties, hence the MyBase and Me qualifiers.
        ''' </summary>
        Public Sub New(ByVal Type As EnumLogType, ByVal Title As String)
            MyBase.Title = Title
            Me.Type = Type
        End Sub

        Public Sub New(ByVal eTitle As String, ByVal eMessage As String, ByVal eCategory As String, ByVal eSource As String, ByVal eStyle As EnumRecordStyle, ByVal eUniqueKey As String)
            MyBase.New(eTitle, eMessage, eCategory, eSource, eStyle, eUniqueKey)
        End Sub
        Public Sub New(ByVal eType As EnumLogType, ByVal eTitle As String, ByVal Message As String)
            ' Passes Nothing as the unique key, so events made here, and by the five-argument
            ' constructor, fail IsValid.
            MyBase.New(eTitle, Message, Nothing, Nothing, BaseMonitoring.EnumRecordStyle.Log_All, Nothing)
            Me.Type = eType
        End Sub

        Public Sub New(ByVal Type As EnumLogType, ByVal Title As String, ByVal Message As String, ByVal Category As String, ByVal Source As String)
            MyBase.new(Title, Message, Category, Source, BaseMonitoring.EnumRecordStyle.Log_All, Nothing)
            Me.Type = Type
        End Sub
        ''' <summary>
        ''' The initializer runs before each constructor body, so constructors that set Type
        ''' override Info, while the parameterless and six-argument ones keep it.
        ''' </summary>
        Public Property Type As EnumLogType = EnumLogType.Info
        ''' <summary>
        ''' No member of this class sets it; it is only reported.
        ''' </summary>
        Public Property LogCount As Integer

        Public Overrides Function GetSystemStateReportItem() As SystemStateReportItem
            Dim ss As SystemStateReportItem
            ss = New SystemStateReportItem("Log item")
            ss.Add(New SystemStateReportItem("Title", Me.Title))
            ss.Add(New SystemStateReportItem("Unique Key", Me.UniqueKey))
            ss.Add(New SystemStateReportItem("Created", Me.Created))
            ss.Add(New SystemStateReportItem("Message", Me.Message))
            ' Reported as the enum member name, such as Warning.
            ss.Add(New SystemStateReportItem("Type", Me.Type.ToString))
            ss.Add(New SystemStateReportItem("Category", Me.Category))
            ss.Add(New SystemStateReportItem("Source", Me.Source))
            ss.Add(New SystemStateReportItem("LogCount", Me.LogCount))
            Return ss
        End Function
    End Class


End Namespace
