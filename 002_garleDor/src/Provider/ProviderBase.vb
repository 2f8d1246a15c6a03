' Defines the abstract base every provider builds on: the service and price-mode codes, the
' members a concrete provider must supply, and overridable hooks for OAuth token handling and for
' each data service. Almost every hook returns Nothing or does nothing until a subclass overrides
' it, so callers must treat a Nothing result as "service not offered". The token flow ends when a
' subclass calls NotifyProcessTokensComplete, which raises OnNotifyProcessTokensComplete to
' listeners. ProviderID is read lazily from AddinInfo and then cached, while KeyName always holds
' a non-empty name.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Media
Imports garleDor.Abstracts
Imports garleDor.Addin
Imports garleDor.Data
Imports garleDor.Generics
Imports garleDor.Interfaces
Imports garleDor.Provider.Security
Imports garleDor.Response
Imports Account = garleDor.Abstracts.Account
Imports LimitOrderBook = garleDor.Abstracts.LimitOrderBook

Namespace Provider

    ''' <summary>
    '''     Provides an interface on which client providers will implement.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <ComVisible(True)>
    <Serializable>
    Public MustInherit Class ProviderBase
        Inherits SuperBaseAbstract
        Implements IEqualityComparer(Of BaseAbstract)
        Implements IAddinClassInfo

        ''' <summary>
        ''' Starts at 1, so a field of this type that was never assigned holds 0, which matches no
        ''' member.
        ''' </summary>
        Public Enum EnumPriceTypesMode
            Normal = 1
            Robot_Trades = 2
            Advanced_Options = 3
        End Enum

        ''' <summary>
        ''' Codes are grouped by hundreds: 100 alerts, 200s quotes and lookups, 300s orders, 400s
        ''' account, chart and token services, 500 order-book streaming and 1000 custom services.
        ''' ProviderServicesMapDetail.Service stores one of these values, and NA = 0 is what an
        ''' unset one reads as.
        ''' </summary>
        Public Enum EnumProviderServices
            NA = 0
            Alerts = 100
            Equity_Quote = 200
            Equity_Top_List = 201
            Equity_Streaming_Quote = 220
            Equity_Streaming_Quote_Supplement = 221
            DOW_NASDAQ_SP_Quote_Supplement = 225


            '   Account and Product Look-Up Services
            ProductLookupRequest = 203
            OptionChainRequest = 205
            OptionExpiredatesRequest = 207


            '   Order Control Services
            OrderListRequest = 301
            OrderRequest = 305
            OrderCancelRequest = 306

            AccountList = 400
            AccountPositionsRequest = 402
            AccountBalanceRequest = 404

            ChartsRequest = 411

            '   Token Refresh Services
            Token_Refresh_Request = 440

            CustomServiceRequest = 1000

            Streaming_Limit_Order_Book = 500
        End Enum

#Region "   IEqualityComparer Methods   "

        ''' <summary>
        ''' Hands the comparison to x's own two-argument Equals, so x must not be Nothing or the
        ''' call throws NullReferenceException.
        ''' </summary>
        Public Function Equals(x As BaseAbstract, y As BaseAbstract) As Boolean Implements IEqualityComparer(Of BaseAbstract).Equals
            Return x.Equals(x, y)
        End Function

        ''' <summary>
        ''' Hands hashing to the object's own one-argument GetHashCode overload, so obj must not be
        ''' Nothing.
        ''' </summary>
        Public Function GetHashCode(obj As BaseAbstract) As Integer Implements IEqualityComparer(Of BaseAbstract).GetHashCode
            Return obj.GetHashCode(obj)
        End Function

#End Region


        ''' <summary>
        ''' Carries whether the token process succeeded, so subscribers can go on with or stop the
        ''' logon.
        ''' </summary>
        Public Event OnNotifyProcessTokensComplete(TokenProcessIsValid As Boolean)

        ''' <summary>
        ''' Protected so only subclasses raise the event, normally once their token handling has
        ''' finished.
        ''' </summary>
        Protected Sub NotifyProcessTokensComplete(TokenProcessIsValid As Boolean)
            RaiseEvent OnNotifyProcessTokensComplete(TokenProcessIsValid)
        End Sub

        ''' <summary>
        ''' Each concrete provider must supply its authentication details, add-in metadata and a
        ''' 16-pixel icon.
        ''' </summary>
        Public MustOverride ReadOnly Property Authentication As AuthenticationInfo
        Public MustOverride ReadOnly Property AddinInfo As AddinClassInfo Implements IAddinClassInfo.AddinInfo
        Public MustOverride ReadOnly Property Icon16 As ImageSource

        ''' <summary>
        ''' Each concrete provider returns the list that describes which services it offers.
        ''' </summary>
        Public MustOverride Function GetSupportedServicesMapping() As List(Of ProviderServicesMap)


        Private _ProviderID As String

        ''' <summary>
        ''' Both streaming flags default to False, and a provider that streams must override them.
        ''' </summary>
        Public Overridable ReadOnly Property IsStreamingEquityQuotes As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IsStreamingForexQuotes As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ProviderID As String
            Get
                ' In Visual Basic a string compared with "= Nothing" is also equal to "", so a
                ' null or empty cache triggers a lookup. If UniqueGUID is itself empty, AddinInfo
                ' is read again on every call.
                If _ProviderID = Nothing Then _ProviderID = AddinInfo.UniqueGUID
                Return _ProviderID
            End Get
        End Property

        Public Property KeyName As String
            Get
                ' KeyName and the working-directory name share one backing field.
                Return _WorkingDirectoryName
            End Get
            Set
                ' Because "= Nothing" also matches "", both Nothing and "" are stored as
                ' "UntitledProvider". For example, setting KeyName to "" and then reading it
                ' returns "UntitledProvider".
                If Value = Nothing Then Value = "UntitledProvider"
                _WorkingDirectoryName = Value
            End Set
        End Property


        ''' <summary>
        ''' Gives KeyName its value before anything is ever assigned to it.
        ''' </summary>
        Private _WorkingDirectoryName As String = "UntitledProvider"


#Region "   Properties  "

        Public Function IsBroker() As Boolean

            ' TypeOf also matches subclasses of Broker, so any derived broker type returns True.
            If TypeOf Me Is Broker Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Property SkipsFirstAuthorizationProcess As Boolean
        Public Property HiddenOnLogonForm As Boolean
        Public Property ByPassGetTokenProcess As Boolean
        Public Property RequiresRefreshInterval As Boolean
        ''' <summary>
        ''' A zero TimeSpan, so no refresh period applies until one is set.
        ''' </summary>
        Public Property RefreshInterval As TimeSpan = New TimeSpan(0)
        Public Property RequiresSecureOAuthAccessTokenURL As Boolean

#End Region


#Region "   Factory routines for OAuth protocol "

        ''' <summary>
        ''' Plain auto-properties with no checks. Subclasses may override them to read or store the
        ''' credentials elsewhere.
        ''' </summary>
        Public Overridable Property OAuth_Consumer_Key As String
        Public Overridable Property OAuth_Consumer_Secret As String
        Public Overridable Property OAuth_Token As String
        Public Overridable Property OAuth_Token_Secret As String
        Public Overridable Property OAuth_Verifier As String
        Public Overridable Property Refresh_Token As String
        Public Overridable Property Token_Expires_in As Integer


        ''' <summary>
        '''     Used to obtain a new new access_token (oauth_token).
        ''' </summary>
        ''' <param name="oauth_access_token"></param>
        ''' <param name="oauth_access_secret"></param>
        ''' <returns></returns>
        Public Overridable Function GetRenewAccessTokenURL(oauth_access_token As String, oauth_access_secret As String) As String
            ' Nothing means no renewal URL, and the other URL builders below behave the same way.
            Return Nothing
        End Function

        Public Overridable Function GetAccessTokenURL(oauth_consumer_key As String, oauth_consumer_secret As String, oauth_request_token As String, oauth_token_secret As String, oauth_verifier As String) As String
            Return Nothing
        End Function

        Public Overridable Function GetAccessTokenRedirectURL(oauth_consumer_key As String, request_token As String) As String
            Return Nothing
        End Function

        Public Overridable Function GetRequestTokenURL(oauth_consumer_key As String, oauth_consumer_secret As String) As String
            Return Nothing
        End Function

#End Region


        ''' <summary>
        '''     The main purpose of this method is to request and receive an access token or if the access token already exists, it
        '''     will in fact retrieve them and pass this information to a UIProvider. The best way to illustrate this purpose via a
        '''     GUI.
        ''' </summary>
        Public Overridable Sub GetAccessTokenAsync()

        End Sub

        Public Overridable Sub CancelPendingRequest()

        End Sub

        ''' <summary>
        ''' Does nothing by default and does not raise OnNotifyProcessTokensComplete. An override
        ''' that wants listeners told must call NotifyProcessTokensComplete itself.
        ''' </summary>
        Public Overridable Sub ProcessTokens(Result As String)
            Return
        End Sub


        ''' <summary>
        '''     Only called when the application loads initially. This method is responsible for loading any elements potentially
        '''     required by provider. (I.E. market calendars or datasets specific to the Provider)
        ''' </summary>
        Public Overridable Sub Initialize()

        End Sub


#Region "   Services by Provider    "


        ''' <summary>
        ''' Each service request below returns Nothing, not a response object, until overridden, so
        ''' callers must check for Nothing before reading a status or data.
        ''' </summary>
        Public Overridable Function RequestEquityTopList(ListOfTopListKeys As IEnumerable(Of String)) As ProviderDataResponse(Of IEnumerable(Of EquityTopListQuote))
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns Nothing by default, so a provider that needs token refreshing must override
        ''' this.
        ''' </summary>
        Public Overridable Function RequestTokenRefresh() As ProviderDataResponse(Of Boolean)
            Return Nothing
        End Function


        ''' <summary>
        ''' CustomServiceKey names which custom service to run. The key matches
        ''' ProviderServicesMapDetail.CustomServiceKey.
        ''' </summary>
        Public Overridable Function RequestCustomService(CustomServiceKey As String) As ProviderDataResponse(Of Boolean)
            Return Nothing
        End Function

        Public Overridable Function RequestAccountList() As ProviderDataResponse(Of IEnumerable(Of Account))
            Return Nothing
        End Function


        '   STREAM EQUITY QUOTES
        Public Overridable Function RequestStreamingEquityQuotes(l As IEnumerable(Of Quote)) As ProviderDataResponse(Of IEnumerable(Of StreamingObject(Of Quote)))
            Return Nothing
        End Function

        Public Overridable Function RequestStreamingLimitOrderBook(l As IEnumerable(Of LimitOrderBook)) As ProviderDataResponse(Of IEnumerable(Of StreamingObject(Of LimitOrderBook)))
            Return Nothing
        End Function


        Public Overridable Function RequestEquityQuotes(l As IEnumerable(Of Quote)) As ProviderDataResponse(Of IEnumerable(Of Quote))
            Return Nothing
        End Function


        ''' <summary>
        ''' The balance, position and order-list requests are each scoped by an account number
        ''' string.
        ''' </summary>
        Public Overridable Function RequestAccountBalance(AccountNumber As String) As ProviderDataResponse(Of IEnumerable(Of AccountBalance))
            Return Nothing
        End Function

        Public Overridable Function RequestAccountPositions(AccountNumber As String) As ProviderDataResponse(Of IEnumerable(Of AccountPosition))
            Return Nothing
        End Function


        Public Overridable Function RequestOptionChainExpirationDates(e As OptionChainExpirationDateRequest) As ProviderDataResponse(Of IEnumerable(Of OptionChainExpirationDate))
            Return Nothing
        End Function

        Public Overridable Function RequestOptionChain(e As OptionChainRequest) As ProviderDataResponse(Of IEnumerable(Of OptionChain))
            Return Nothing
        End Function


        Public Overridable Function RequestOrderList(AccountNumber As String) As ProviderDataResponse(Of IEnumerable(Of OrderList))
            Return Nothing
        End Function

        ''' <summary>
        ''' The response carries an OrderList.
        ''' </summary>
        Public Overridable Function RequestOrderPlacement(e As Order) As ProviderDataResponse(Of OrderList)
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing by default, so a caller that needs an order ID must handle a provider
        ''' that does not create one.
        ''' </summary>
        Public Overridable Function GetNextOrderID() As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Takes the OrderList entry to cancel and answers with an OrderList response.
        ''' </summary>
        Public Overridable Function RequestOrderCancel(e As OrderList) As ProviderDataResponse(Of OrderList)
            Return Nothing
        End Function


        ''' <summary>
        ''' The request object describes the historical range, and the result is a single chain of
        ''' data points.
        ''' </summary>
        Public Overridable Function RequestChartData(e As HistQuoteDataBaseRequest) As ProviderDataResponse(Of HistoricalDataPointChain)
            Return Nothing
        End Function


        ''' <summary>
        ''' Unlike the other hooks this never returns Nothing. The default builds a BasicResponse
        ''' holding one error, so a caller that checks Errors sees the failure and a provider must
        ''' override this to support custom logon.
        ''' </summary>
        Public Overridable Function AuthenticateUsingCustomWorkflow() As BasicResponse

            Dim r As New BasicResponse()
            r.Errors.Add("No custom authentication available!")
            Return r

        End Function

#End Region

    End Class

End Namespace
