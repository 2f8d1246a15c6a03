Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts

Namespace Provider

    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <Serializable>
    Public Class ProviderServicesMapDetail
        Inherits SuperBaseAbstract


#Region "   Properties  "

        Public Property Service As ProviderBase.EnumProviderServices
        Public Enum EnumRunState
            Overrides_Other_Services
            Runs_Parallel_To_Other_Services
        End Enum


        ''' <summary>
        '''     If the service was processed, we need to determine if we should sleep after
        '''     processing this service or not. If the status is ::
        ''' 
        '''     No_Request_To_Broker_Was_Made (it does not sleep).
        '''     Any other status (it sleeps).
        ''' 
        ''' </summary>
        ''' <param name="ResponseStatus"></param>
        ''' <returns></returns>
        Public Function RequiresSleep(ResponseStatus As ProviderDataResponseStatus.EnumResponseStatus) As Boolean
            ' Only No_Request_To_Broker_Was_Made skips the sleep. Every other status sleeps,
            ' including failures.
            Select Case ResponseStatus
                Case ProviderDataResponseStatus.EnumResponseStatus.No_Request_To_Broker_Was_Made
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Public Property RunState As EnumRunState
        Public Property ServiceRequestLimit As Integer

        ''' <summary>
        '''     Used in batch services.
        ''' </summary>
        ''' <returns></returns>
        Public Property MaximumItemsPerRequest As Integer = 1

        ''' <summary>
        '''     If a service is of implicit type :: Serivce.IS_BATCH_SERVICE, then this value will override the default value of
        '''     "ItemsPerRequestDefault". When Setting a value of 0 for either the
        '''     "ItemsPerRequestMin" and/or "ItemsPerRequestMax", in effect will override the service by setting the value to 0
        '''     for BOTH "ItemsPerRequestMin and ItemsPerRequestMax" definitively disabling BATCH VERSION and instead
        '''     allowing the run-mode to operate in SINGLETON mode.
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemsPerRequestMin As Integer = 1

        Public Property ItemsPerRequestMax As Integer = 1

        Public Property ItemsPerRequestIsEditable As Boolean

        Public Property CustomServiceKey As String

        Public Property RateLimit As TimeSpan = New TimeSpan(0)
        Public Property RateLimitMin As TimeSpan = New TimeSpan(0)
        Public Property RateLimitMax As TimeSpan = New TimeSpan(0)
        Public Property RateLimitIsEditable As Boolean

        Public Overrides Function Copy() As Object
            Dim e As XElement = CreateNewXElement(Me)
            ' TimeSpans are written as tick counts so Load can rebuild them with FromTicks. One
            ' second is 10,000,000 ticks. Copy returns this XElement, not a new instance of the
            ' class.
            SaveAttributeShared(e, NameOf(RateLimit), RateLimit.Ticks)
            SaveAttributeShared(e, NameOf(RateLimitMin), RateLimitMin.Ticks)
            SaveAttributeShared(e, NameOf(RateLimitMax), RateLimitMax.Ticks)
            Return e
        End Function


        Public Overrides Sub Load(e As XElement)
            MyBase.Load(e)
            ' A missing attribute loads as 0 ticks, which CanExecute treats as no rate limit.
            RateLimit = TimeSpan.FromTicks(LoadAttributeShared(e, NameOf(RateLimit), 0))
            RateLimitMin = TimeSpan.FromTicks(LoadAttributeShared(e, NameOf(RateLimitMin), 0))
            RateLimitMax = TimeSpan.FromTicks(LoadAttributeShared(e, NameOf(RateLimitMax), 0))
        End Sub


        ''' <summary>
        '''     Used to temporarily disable this specific service. All subsequent calls will fail until
        '''     "Disable" is set to false.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property Disabled As Boolean

#End Region

        Public Sub New()
        End Sub

        Public Sub New(e As ProviderBase.EnumProviderServices, MaxItemsPerRequest As Integer)
            MaximumItemsPerRequest = MaxItemsPerRequest
            Service = e
        End Sub

        ''' <summary>
        ''' The maximum range comes before the minimum in this parameter list, so callers must pass
        ''' them in that order.
        ''' </summary>
        Public Sub New(e As ProviderBase.EnumProviderServices, MaxItemsPerRequest As Integer, ItemsPerRequestMaxRange As Integer, ItemsPerRequestMinRange As Integer, Editable As Boolean)
            MaximumItemsPerRequest = MaxItemsPerRequest
            Service = e
            ItemsPerRequestMin = ItemsPerRequestMinRange
            ItemsPerRequestMax = ItemsPerRequestMaxRange
            ItemsPerRequestIsEditable = Editable
        End Sub

#Region "   Rate Limit  "

        Private _Stopwatch As New Stopwatch


        ''' <summary>
        '''     Will detemine whether this provider is able to execute based on it's RateLimit
        '''     criteria. The implementation of this method should allow significant interval
        '''     for the provider to satify resource drainage limitations imposed by broker services.
        ''' </summary>
        ''' <returns></returns>
        Public Function CanExecute() As Boolean
            ' Disabled blocks every call. With RateLimit at 500 ms, 600 ms elapsed gives True and
            ' 200 ms gives False. A stopwatch that was never started reads 0 elapsed, so a nonzero
            ' limit blocks until Start is called.
            If Disabled Then Return False
            If _Stopwatch.Elapsed.TotalMilliseconds > RateLimit.TotalMilliseconds Then
                Return True
            End If

            ' A zero RateLimit means no limit, so only Disabled can block here.
            Return RateLimit.TotalMilliseconds = 0 AndAlso Not Disabled

        End Function


        Public Sub Start()
            _Stopwatch.Start()
        End Sub

        Public Sub StartIfNotRunning()
            If Not _Stopwatch.IsRunning Then Start()
        End Sub

        ''' <summary>
        ''' This zeroes the elapsed time and stops the stopwatch. With a nonzero RateLimit,
        ''' CanExecute then stays False until Start or Restart is called.
        ''' </summary>
        Public Sub Reset()
            _Stopwatch.Reset()
        End Sub

        Public Sub [Stop]()
            _Stopwatch.Stop()
        End Sub

        Public Sub Restart()
            _Stopwatch.Restart()
        End Sub


        ''' <summary>
        ''' The value changes only through IncrementInterval and ResetInterval, which write the
        ''' backing field.
        ''' </summary>
        Public ReadOnly Property Interval As Integer

        Public Sub IncrementInterval()
            _Interval += 1
        End Sub

        Public Sub IncrementInterval(Limit As Integer)
            IncrementInterval()

            ' A Limit of 0 means the counter never wraps. With Limit 3, the values after each call
            ' run 1, 2, 0, 1, 2, 0.
            If _Interval >= Limit AndAlso Limit <> 0 Then
                ResetInterval()
            End If
        End Sub

        Private Sub ResetInterval()
            _Interval = 0
        End Sub

#End Region

    End Class
End Namespace
