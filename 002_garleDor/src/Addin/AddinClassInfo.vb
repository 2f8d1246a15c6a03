Imports garleDor.Abstracts
Imports garleDor.Attributes
Imports System.Linq
Imports System.Reflection
Imports System.ComponentModel.DataAnnotations
Imports GSObservable

Namespace Addin
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class AddinClassInfo : Inherits AddinClassInfoBase

        ''' <summary>
        ''' Joins priority and title with an underscore, so priority 3 and title "Trend" give
        ''' "3_Trend". The result is text, so in a string sort "10_..." comes before "9_..." because
        ''' characters are compared one by one.
        ''' </summary>
        Public Function GetSortTitle() As String
            Return Me.SortPriority & "_" & Me.Title
        End Function

        Private _Tag As String
        ''' <summary>
        ''' Browsable(False) keeps this property out of property-browsing controls such as a
        ''' PropertyGrid, as it does for Path, FullNameSpaceClassName, ChartType,
        ''' ChartsMultipleSeries and Licenses.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public Property Tag() As String
            Get
                Return _Tag
            End Get
            Set(ByVal value As String)
                _Tag = value
            End Set
        End Property

        Private _Title As String
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

        Private _Description As String
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Private _Publisher As String
        Public Property Publisher() As String
            Get
                Return _Publisher
            End Get
            Set(ByVal value As String)
                _Publisher = value
            End Set
        End Property

        Private _PublisherSite As String
        Public Property PublisherSite() As String
            Get
                Return _PublisherSite
            End Get
            Set(ByVal value As String)
                _PublisherSite = value
            End Set
        End Property

        Private _PublisherContact As String
        Public Property PublisherContact() As String
            Get
                Return _PublisherContact
            End Get
            Set(ByVal value As String)
                _PublisherContact = value
            End Set
        End Property

        ''' <summary>
        ''' Instances that never set a group title report "Other Tools". The setter does not check
        ''' its value, so assigning Nothing replaces this default.
        ''' </summary>
        Private _ToolbarGroupTitle As String = "Other Tools"
        Public Property ToolbarGroupTitle() As String
            Get
                Return _ToolbarGroupTitle
            End Get
            Set(ByVal value As String)
                _ToolbarGroupTitle = value
            End Set
        End Property

        Private _UpdateURLFolder As String
        Public Property UpdateURLFolder() As String
            Get
                Return _UpdateURLFolder
            End Get
            Set(ByVal value As String)
                _UpdateURLFolder = value
            End Set
        End Property

        Private _Path As String
        <System.ComponentModel.Browsable(False)>
        Public Property Path() As String
            Get
                Return _Path
            End Get
            Set(ByVal value As String)
                _Path = value
            End Set
        End Property

        Private _FullNameSpaceClassName As String
        <System.ComponentModel.Browsable(False)>
        Public Property FullNameSpaceClassName() As String
            Get
                Return _FullNameSpaceClassName
            End Get
            Set(ByVal value As String)
                _FullNameSpaceClassName = value
            End Set
        End Property

        Private _ChartType As EnumChartType
        <System.ComponentModel.Browsable(False)>
        Public Property ChartType() As EnumChartType
            Get
                Return _ChartType
            End Get
            Set(ByVal value As EnumChartType)
                _ChartType = value
            End Set
        End Property

        Private _ChartsMultipleSeries As Boolean
        <System.ComponentModel.Browsable(False)>
        Public Property ChartsMultipleSeries() As Boolean
            Get
                Return _ChartsMultipleSeries
            End Get
            Set(ByVal value As Boolean)
                _ChartsMultipleSeries = value
            End Set
        End Property

        ''' <summary>
        ''' Released starts at a fixed date rather than the Date default, so an instance that sets
        ''' neither Released nor Updated still reports a real date from both.
        ''' </summary>
        Private _Released As Date = New Date(2013, 1, 1)
        'Mandatory What version is shown in the store Next = "Updated" "Updated is used to show the update
        Public Property Released() As Date
            Get
                Return _Released
            End Get
            Set(ByVal value As Date)
                _Released = value
            End Set
        End Property

        Private _Updated As Date = New Date
        Public Property Updated() As Date
            Get
                ' The Date default value marks Updated as unset, so reading it returns Released
                ' instead. If only Released is assigned, Updated returns that same date, and any
                ' other assigned date is returned as is. Assigning the Date default again brings
                ' back the fallback.
                If _Updated = New Date Then
                    Return Released
                End If
                Return _Updated
            End Get
            Set(ByVal value As Date)
                _Updated = value
            End Set
        End Property

        Private _Version As String = "1.0.0.0"
        'Version of the assembly
        Public Property Version() As String
            Get
                Return _Version
            End Get
            Set(ByVal value As String)
                _Version = value
            End Set
        End Property

        Private _QuickInfoURL As String
        Public Property QuickInfoURL() As String
            Get
                Return _QuickInfoURL
            End Get
            Set(ByVal value As String)
                _QuickInfoURL = value
            End Set
        End Property

#Region "Minimal"
        Private _IsObsolete As Boolean
        Public Property IsObsolete() As Boolean
            Get
                Return _IsObsolete
            End Get
            Set(ByVal value As Boolean)
                _IsObsolete = value
            End Set
        End Property

        ''' <summary>
        ''' Joins UniqueGUID, FullNameSpaceClassName, Path and Title with semicolons in this fixed
        ''' order, and FromMinimalDescription reads them back by position. Nothing values become
        ''' empty segments, so setting only the GUID and the title gives "g;;;T".
        ''' </summary>
        Public Overloads Function ToMinimalDescription() As String
            Return Me.UniqueGUID & ";" & Me.FullNameSpaceClassName & ";" & Me.Path & ";" & Me.Title
        End Function

        Public Overloads Sub FromMinimalDescription(ByVal ss As String) 
            ' Splits on every semicolon and assigns the first four segments by position. Nothing
            ' input throws NullReferenceException, and fewer than four segments throws
            ' IndexOutOfRangeException. A title that contains a semicolon is cut at it, because
            ' only the fourth segment is kept. Empty segments assign empty strings.
            Dim parts As String() = ss.Split(";"c)
            Me.UniqueGUID = parts(0)
            Me.FullNameSpaceClassName = parts(1)
            Me.Path = parts(2)
            Me.Title = parts(3)
        End Sub
#End Region

        Private _Licenses As List(Of License.garleDorLicense)
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Licenses() As List(Of License.garleDorLicense)
            Get
                ' The list is created on first read, so callers can add licenses to the returned
                ' list directly. The property has no setter, so the same instance is kept after
                ' that.
                If _Licenses Is Nothing Then
                    _Licenses = New List(Of License.garleDorLicense)
                End If
                Return _Licenses
            End Get
        End Property

        Private _SortPriority As Integer
        Public Property SortPriority() As Integer
            Get
                Return _SortPriority
            End Get
            Set(ByVal value As Integer)
                _SortPriority = value
            End Set
        End Property


        Public Function HasLicense() As Boolean
            ' Reads the backing field rather than Licenses, so checking never creates the list. It
            ' returns False both when the list was never created and when it is empty.
            Return _Licenses IsNot Nothing AndAlso _Licenses.Any
        End Function

        ''' <summary>
        ''' Each member has an explicit value, so values do not follow source order: Program is 5,
        ''' while PlatformWindow, listed after it, is 4. Renumbering a member changes which member
        ''' an existing integer converts back to.
        ''' </summary>
        Public Enum EnumAddinType As Integer
            NoneSet = 0
            Signal = 1
            Candle_Stick_Pattern = 2
            Technical = 3
            Program = 5
            PlatformWindow = 4
            Trigger = 6
            QuoteSignal = 7
            AnalysisWindow = 8
            SymbolSelector = 9
            StrategyUtility = 10
            Scanner = 11
            Notification = 12
            Chart_Pattern = 13
            Box = 14
            Data_Miner = 15
            OptionsChainDirectProvider = 20
            OnDemandDataProvider = 21
            AnalysisWindowSolution = 22
            Property_Extension = 23
            Financial_Model = 24
            Financial_Model_Solution = 25
            Price_Level = 26
            Scripting = 200
            DatabaseProvider = 300
        End Enum

        Public Enum EnumChartType As Integer
            NA = 0
            WithStockPrices = 1
            TechnicalValuesOnly = 2
            Plots_On_None = 3
        End Enum
    End Class
     
End Namespace
