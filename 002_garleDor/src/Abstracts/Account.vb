' Represents one brokerage account, keyed by its ID and broker, with a description, a margin level
' and a net value for display in bound grids. RowID and DisplayName build text from the ID.
' SaveMinimum writes just enough XML to identify the account. The XElement constructor passes
' rebuilding to the inherited Load, which is how AccountGroup restores its members.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices

Namespace Abstracts

    <System.ComponentModel.Bindable(True), Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class Account
        Inherits AccountBase
#Region "Properties"

        Public Sub New(ID As String, ProviderID As String)
            MyBase.New()
            accountID = ID
            Me.BrokerID = ProviderID
        End Sub

        Public Sub New(ID As String, ProviderID As String, accountDesc As String)
            MyBase.New()
            accountID = ID
            Me.BrokerID = ProviderID
            Me.accountDesc = accountDesc
        End Sub


        Public Sub New(ID As String)
            MyBase.New()
            accountID = ID
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(e As XElement)
            Load(e)
        End Sub


        ''' <summary>
        ''' Joins the ID and the broker with an underscore, so ID "A1" at broker "B2" gives "A1_B2";
        ''' a missing part becomes empty text.
        ''' </summary>
        Public Overrides ReadOnly Property RowID As String
            Get
                Return accountID & "_" & Me.BrokerID
            End Get
        End Property

        Public Overridable Property DisplayName As String
            Get
                ' Needs an ID of at least eight characters: "12345678" with description "Main"
                ' gives "1234-5678 : Main", while a shorter or missing ID throws inside the Try
                ' and falls back to "Account".
                Try
                    Return $"{accountID.Substring(0, 4)}-{accountID.Substring(4, 4)} : {accountDesc}"
                Catch ex As Exception
                    Return "Account"

                End Try
            End Get
            Set(value As String)
                ' The assigned value is discarded; setting only raises the change notice so
                ' bindings reread the computed text.
                NotifyChange("DisplayName")

            End Set
        End Property

        <Display(Name:="Name", Description:="A description of the user account.")>
        Public Property accountDesc As String

        <Display(Name:="Margin Level", Description:="The level of the margin account.")>
        Public Property marginLevel As String

        ''' <summary>
        ''' Total value of the account (cash + stocks, options, mutual funds, bonds, etc)
        ''' </summary>
        <Display(Name:="Net Account Value", Description:="The total value of the account (cash + stocks, options, mutual funds, bonds, etc).")>
        Public Property netAccountValue As String

#End Region

        Public Overrides Function GetDefaultColumns() As List(Of String)
            Return New List(Of String) From {"accountID", "accountDesc", "netAccountValue", "marginLevel", "registrationType"}
        End Function

        ''' <summary>
        ''' VB string comparison treats Nothing and "" alike, so an unset ID and an empty ID both
        ''' fail.
        ''' </summary>
        Public Overrides Function IsValid() As Boolean
            Return accountID <> Nothing

        End Function

        ''' <summary>
        ''' Writes only the type name, accountID and a Broker attribute; AccountGroup.Save nests one
        ''' of these per member.
        ''' </summary>
        Public Function SaveMinimum() As XElement
            Dim Q = CreateNewByName(Me.GetType.FullName)
            SaveAttribute(Q, NameOf(accountID), accountID)
            SaveAttribute(Q, "Broker", BrokerID)
            Return Q

        End Function

    End Class
End Namespace
