Imports garleDor.Abstracts
Imports garleDor.Data
Imports garleDor.Addin
Imports garleDor.Interfaces

Imports System.Threading
Imports System.ComponentModel


Namespace Provider


    Public Class SimpleSQLDatabaseProviderConfiguration
        Inherits DatabaseProviderConfiguration

        Public Property SQL_Connection_String() As String

    End Class

    Public MustInherit Class DatabaseProviderConfiguration


    End Class

    Public MustInherit Class DatabaseProvider
        Inherits SuperBaseAbstract
        Implements System.Collections.Generic.IEqualityComparer(Of BaseAbstract)
        Implements IAddinClassInfo

        Public MustOverride Property DatabaseConfiguration As DatabaseProviderConfiguration

        Public MustOverride ReadOnly Property AddinInfo As Addin.AddinClassInfo Implements Interfaces.IAddinClassInfo.AddinInfo

        Public Overridable Sub InitializeDatabase(DBname As String)

        End Sub

        Public Overridable Sub InitializeTable(Of T As BaseAbstract)(ObjectLikeness As T)

        End Sub

        Public Overridable Sub WriteToTable(Of T As BaseAbstract)(e As T)

        End Sub

        Public Overridable Sub ClearTable(Of T As BaseAbstract)()

        End Sub

        Public Overloads Function Equals(x As BaseAbstract, y As BaseAbstract) As Boolean Implements IEqualityComparer(Of BaseAbstract).Equals
            ' Delegates to x's own two-argument Equals, so x must not be Nothing or a
            ' NullReferenceException is thrown.
            Return x.Equals(x, y)
        End Function

        Public Overloads Function GetHashCode(obj As BaseAbstract) As Integer Implements IEqualityComparer(Of BaseAbstract).GetHashCode
            ' Same rule as Equals: obj must not be Nothing.
            Return obj.GetHashCode(obj)
        End Function

    End Class


    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class PreTradeDisclosureInfo

        Public Property HTML As String

        Public Property Url As String

        Public Function RequiresCompliance() As Boolean
            ' In VB, comparing a String to Nothing with = treats Nothing as "". Empty HTML and an
            ' empty Url both count as absent, so the result is False.
            Return Not HTML = Nothing OrElse Not Url = Nothing
        End Function

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class OptionsChainDirectOutput
        Inherits OutputBase

        Public Property Data As List(Of OptionChain) = New List(Of OptionChain)

    End Class

    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Serializable>
    Public MustInherit Class OnDemandDataProviderInput
        Inherits InputSuperBase

        Private _Mapping As New Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer)

        Public Overridable ReadOnly Property DatatableMapping As Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer)
            Get
                ' Guarantees the getter never returns Nothing, even if the field was cleared.
                If _Mapping Is Nothing Then
                    _Mapping = New Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer)
                End If
                Return _Mapping
            End Get
        End Property

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class OnDemandDataProviderOutput
        Inherits OutputBase

        Private _data As DataTable
        Public ReadOnly Property Data As DataTable
            Get
                Return _data
            End Get
        End Property

        Private _DatapointMapping As Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer)
        Public ReadOnly Property DatapointMapping As Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer)
            Get
                Return _DatapointMapping
            End Get
        End Property

        ''' <summary>
        ''' Stores the given table and mapping references as they are. Both stay Nothing until this
        ''' is called.
        ''' </summary>
        Public Sub SetData(t As DataTable, m As Dictionary(Of HistoricalDataPoint.EnumHistoricalDatapointFields, Integer))
            _data = t
            _DatapointMapping = m
        End Sub

        Public Function ToHistoricalData() As HistoricalDataPointChain
            ' Passes whatever SetData stored, including Nothing when SetData was never called.
            Return New HistoricalDataPointChain(_data, _DatapointMapping)
        End Function

    End Class

    <Serializable>
    Public MustInherit Class OnDemandDataProvider(Of T As OnDemandDataProviderInput)
        Inherits Addin.AddinGenericBase(Of T, OnDemandDataProviderOutput)

        Public Overrides Function GetData(e As T) As OnDemandDataProviderOutput
            ' The base returns Nothing. A provider that does not override this gives callers no
            ' output object.
            Return Nothing
        End Function

    End Class

    <Serializable>
    Public MustInherit Class ScannerProvider
        Inherits AddinBase

        Public Function GetData(e As ScannerProviderInput) As ScannerProviderOutput
            ' Not overridable and always returns Nothing. Scanner results come from
            ' GetScannerResultsOnDemand.
            Return Nothing
        End Function

        Public Overridable Function GetScannerResultsOnDemand(e As ScannerProviderInput) As List(Of Quote)
            ' The default is an empty list, never Nothing.
            Return New List(Of Quote)
        End Function

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class ScannerProviderOutput
        Inherits OutputBase

        Public Property Data As DataTable

        Public Property SymbolColumnIndex As Integer

        Public Property TotalPages As Integer

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class BrokerCommissionStructure

        Sub New()

        End Sub

        Sub New(EntryPerShareLotFee As Decimal, ExitFeeSharesLots As Decimal, FeeEntryPertrade As Decimal, BaseExitFeePertrade As Decimal, TheFeesAreCalculatedPerShare As Boolean)
            EntryFeePerShareOrContract = EntryPerShareLotFee
            ExitFeePerShareOrContract = ExitFeeSharesLots
            EntryBaseFee = FeeEntryPertrade
            ExitBaseFee = BaseExitFeePertrade
            ' CDec of a Boolean gives -1 for True and 0 for False in VB, so this Decimal holds -1
            ' or 0 when set through this constructor.
            FeesAreCalculatedPerShare = CDec(TheFeesAreCalculatedPerShare)
        End Sub

        Public Property EntryFeePerShareOrContract As Decimal

        Public Property ExitFeePerShareOrContract As Decimal

        ''' <summary>
        ''' This determines if the fee schedule is calculated on a per-share basis.
        ''' Most Equity brokers won't use this, given that most will consider the cost
        ''' per-trade, rather than per individual share. Though each share is separately 
        ''' priced, and may have separate commissions depending on the broker.
        ''' </summary>
        Public Property FeesAreCalculatedPerShare As Decimal

        Public Property EntryBaseFee As Decimal

        Public Property ExitBaseFee As Decimal

        Public Function GetCommissionFee(o As OrderList) As Decimal
            Return GetCommissionFee(o.IsEnteringTrade, CInt(o.filledQuantity))
        End Function

        Public Overridable Function GetCommissionFee(IsEntering As Boolean) As Decimal
            ' Charges one unit's fee plus the base fee. When fees are not per-share, this is the
            ' same as any quantity.
            Return GetCommissionFee(IsEntering, 1)
        End Function

        Public Overridable Function GetCommissionFee(IsEntering As Boolean, Quantity As Integer) As Decimal
            ' Any nonzero flag, -1 from the constructor or 1, means per share and keeps the real
            ' quantity. With 0 the quantity is forced to 1 and the per-unit fee is charged only
            ' once.
            If (Not CBool(FeesAreCalculatedPerShare)) Then
                Quantity = 1
            End If
            ' Worked example: an entry fee of 0.01 per share, an entry base fee of 1.00 and 100
            ' shares. Per-share gives 100 * 0.01 + 1.00 = 2.00. Not per-share gives 1 * 0.01 +
            ' 1.00 = 1.01.
            If (IsEntering) Then
                Return (Quantity * EntryFeePerShareOrContract) + EntryBaseFee
            Else
                Return (Quantity * ExitFeePerShareOrContract) + ExitBaseFee
            End If
        End Function

    End Class

    <Serializable>
    Public Class ProviderDataResponseBasic
        Inherits ProviderDataResponseStatus

        Public Property Data As Object

        Public Sub New(DataResponse As Object, s As ProviderDataResponseStatus.EnumResponseStatus)
            Me.Data = DataResponse
            Me.Status = s
        End Sub

        Public Sub New(DataResponse As Object, s As ProviderDataResponseStatus.EnumResponseStatus, Description As String)
            Me.Data = DataResponse
            Me.Status = s
            Me.Description = Description
        End Sub

        Public Function DataIsNothing() As Boolean
            Return (Me.Data Is Nothing)
        End Function

        Public Function DataIsSomething() As Boolean
            Return Not DataIsNothing()
        End Function

        ''' <summary>
        ''' The base runs first. Data is cleared on every call, even repeated ones, while
        ''' Description is cleared only once.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
            Me.Data = Nothing
        End Sub

    End Class

    <Serializable>
    Public Class ProviderDataResponseStatus
        Implements IDisposable

        Public Enum EnumResponseStatus
            OK = 0                                      ' Default "From data seeder" no need to do anything.

            Failed_No_Data = 1                          ' Yes response back, "No DATA"
            Failed_Unknown_Reason = 2                   ' The request failed for "some" reason, details not provided      
            Failed_Timed_Out = 3                        ' The request Failed, broker timed out                              
            Failed_Corrupt_Data = 4                     ' The request was successful but corrupt even after data cleaning 
            Failed_Server_Error = 5                     ' Broker server error
            Failed_Other_Reason = 6                     ' Although broker does return certain exeptions and identifies them. If it is not identified, it will be set so. (Ex: IBApi has exceptions that are thrown but not all. wrong contract returns a message)
            Failed_Invalid_Data_Request = 7             ' When the request is not legal; Ex A MAIN quote does not have an associated option chain.
            OK_No_Data_Changed = 10                     ' if "it should" has changed by the time or depends on individual context. 
            OK_Data_Deleted = 11                        ' Ex delete open orders broker responds Msg OK ; "Open order removed".
            OK_Data_Added_Or_Modified = 12              ' Ex IBAPI Place order RESPONSE/CALLBACK   ErrorMessage.NoError 	"No Error"	Order processing was OK.

            ''' <summary>
            ''' The values are explicit, with gaps at 8, 9 and 14 to 98. Existing numbers must stay
            ''' unchanged wherever they are compared numerically.
            ''' </summary>
            Request_Was_Already_Made_But_Not_Timedout_Yet = 13
            No_Request_To_Broker_Was_Made = 99          ' when the request is not to broker and is internal, such as generate orderID % 5
        End Enum


        Public Property Status As EnumResponseStatus

        Public Property Description As String

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If (disposing) Then
                    Me.Description = Nothing
                End If
            End If
            ' Set even when disposing is False, so a later Dispose(True) no longer clears
            ' Description.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class ProviderDataResponse(Of T)
        Implements IDisposable
        Implements IProviderDataResponse


        ''' <summary>
        ''' ResponseStatus is already created by its property initializer before this body runs, so
        ''' these assignments do not hit Nothing.
        ''' </summary>
        Public Sub New(e As ProviderDataResponseBasic)
            ' Data is typed Object, so the value from the basic response is taken without checking
            ' that it is a T.
            Me.Data = e.Data
            Me.ResponseStatus.Status = e.Status
            Me.ResponseStatus.Description = e.Description
        End Sub

        Public Sub New(DataResponse As T, s As ProviderDataResponseStatus.EnumResponseStatus)
            Me.Data = DataResponse
            Me.ResponseStatus.Status = s
        End Sub

        Public Sub New(DataResponse As T, s As ProviderDataResponseStatus.EnumResponseStatus, Description As String)
            Me.Data = DataResponse
            Me.ResponseStatus.Status = s
            Me.ResponseStatus.Description = Description
        End Sub

        Public Property Data As Object Implements IProviderDataResponse.Data

        Public Function DataIsNothing() As Boolean
            Return (Me.Data Is Nothing)
        End Function

        Public Function DataIsSomething() As Boolean
            Return Not DataIsNothing()
        End Function

        Public Property ResponseStatus As New ProviderDataResponseStatus Implements IProviderDataResponse.ResponseStatus

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If (disposing) Then
                    ' This response owns its status object and disposes it along with clearing
                    ' Data.
                    Me.ResponseStatus.Dispose()
                    Me.Data = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class ProviderIOBase
        ''' <summary>
        ''' A public field created with each instance, so it starts as an empty list rather than
        ''' Nothing.
        ''' </summary>
        Public Data As New List(Of BaseAbstract)

        Public Property Route As ProviderBase.EnumProviderServices

    End Class


    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public NotInheritable Class ProviderServicesMap

        Public Property Services As New List(Of ProviderServicesMapDetail)

        ''' <summary>
        ''' The default of zero means no throttling until a limit is assigned.
        ''' </summary>
        Public Property RateLimit As New TimeSpan(0)

        Public Property RateLimitMin As New TimeSpan(0)

        Public Property RateLimitMax As New TimeSpan(0)

        Public Property RateLimitIsEditable As Boolean

        ''' <summary>
        ''' Not started when constructed. Start, StartIfNotRunning or Restart must run before
        ''' elapsed time counts.
        ''' </summary>
        Private _Stopwatch As New Stopwatch

        Public Sub Start()
            _Stopwatch.Start()
        End Sub

        Public Sub StartIfNotRunning()
            If (Not _Stopwatch.IsRunning) Then
                Start()
            End If
        End Sub

        ''' <summary>
        ''' Starts the timer of each service detail, not this map's own stopwatch.
        ''' </summary>
        Public Sub StartServicesIfNotRunning()
            For Each ps In Services
                ps.StartIfNotRunning()
            Next
        End Sub

        Public Sub Reset()
            _Stopwatch.Reset()
        End Sub

        Public Sub [Stop]()
            _Stopwatch.Stop()
        End Sub

        Public Sub Restart()
            _Stopwatch.Restart()
        End Sub

        Public Sub SleepIfRequired(s As ProviderServicesMapDetail)
            '
            ' The general principle of rate limit is that on issuing a request/response for any service to the broker within it's allocation
            '  regardless of the Service(Service Request) 
            '       One the very first one; rate limit is ignored. On successive requests (and all previous requests have already received a response
            '  even if it's negative; delay will be performed if the time hasn't yet elapsed since the last response or fullfillment of alloted time
            Dim ms = Math.Max(0, Me.RateLimit.TotalMilliseconds - _Stopwatch.ElapsedMilliseconds)

            ' This method never resets the stopwatch. The caller must Restart it after each
            ' request, or later calls see a growing elapsed time and stop waiting. A stopwatch
            ' that was never started reads 0, so the full limit is slept.
            If (_Stopwatch.ElapsedMilliseconds < Me.RateLimit.TotalMilliseconds) Then
                ' ms is a Double and CInt rounds it to the nearest whole millisecond.
                Thread.Sleep(CInt(ms))
            End If

        End Sub

    End Class

    ''' <summary>
    ''' t acts as 2 things; The data type Type to request/respond about to the broker when a service request is made and also a Command in some cases;
    '''   EX;(Replace data at unique ID and save to disc). A Timespan Interval MUST be assigned; As a Min allowed sampling time from the broker which would be converted and recorded in UTC/GMT. 
    '''   This is useful to set limits when sampling from the broker to avoid delays caused by rate limits during peak times. This can be manually edited subsequently.
    '''   Relative Min (Greater than 0 or NOT Greater than 0). If RELATIVE then use Max Allowed Limit + standar value. If Not Relative then Min Sampling + 2 (to avoid rate limits) or Min Sampling
    ''' </summary>
    <Serializable>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class CustomProviderServicesMapDetail
        Inherits ProviderServicesMapDetail

        ''' <summary>
        ''' Leaves the min/max item range and editability at their defaults. The other constructor
        ''' sets them.
        ''' </summary>
        Public Sub New(CustomServiceRequestKEY As String, MaxItemsPerRequest As Integer)
            Me.CustomServiceKey = CustomServiceRequestKEY
            Me.MaximumItemsPerRequest = MaxItemsPerRequest
            ' Every custom detail is tagged CustomServiceRequest. CustomServiceKey is what tells
            ' them apart.
            Me.Service = ProviderBase.EnumProviderServices.CustomServiceRequest
        End Sub

        Public Sub New(CustomServiceRequestKEY As String, MaxItemsPerRequest As Integer, ItemsPerRequestMaxRange As Integer, ItemsPerRequestMinRange As Integer, Editable As Boolean)
            Me.CustomServiceKey = CustomServiceRequestKEY
            Me.MaximumItemsPerRequest = MaxItemsPerRequest
            Me.Service = ProviderBase.EnumProviderServices.CustomServiceRequest
            ' Note the constructor's parameter order: the max range comes before the min range,
            ' while they are assigned min first here.
            Me.ItemsPerRequestMin = ItemsPerRequestMinRange
            Me.ItemsPerRequestMax = ItemsPerRequestMaxRange
            Me.ItemsPerRequestIsEditable = Editable
        End Sub

    End Class

End Namespace
