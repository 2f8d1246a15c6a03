' Collects the accounts, recipient addresses and subject for a trading report. Both lists start
' empty, but the setters can replace them, even with Nothing.
Imports System.Net.Mail

Namespace Arguments
    <Serializable()>
    Public Class TradingReportRequest
        Private _Accounts As List(Of String) = New List(Of String)
        Public Property Accounts() As List(Of String)
            Get
                Return _Accounts
            End Get
            Set(ByVal value As List(Of String))
                _Accounts = value
            End Set
        End Property

        Private _MailAddresses As List(Of MailAddress) = New List(Of MailAddress)
        Public Property MailAddresses() As List(Of MailAddress)
            Get
                Return _MailAddresses
            End Get
            Set(ByVal value As List(Of MailAddress))
                _MailAddresses = value
            End Set
        End Property

        Private _SubjectDefault As String = "Trading Report"
        Private _Subject As String = _SubjectDefault
        Public Property Subject() As String
            Get
                Return _Subject
            End Get
            Set(ByVal value As String)
                ' VB's = treats an empty string as equal to Nothing, so either one resets the
                ' subject to "Trading Report". The default is kept in its own field so it can be
                ' restored after a change.
                If value = Nothing Then
                    value = _SubjectDefault
                End If
                _Subject = value
            End Set
        End Property

    End Class
End Namespace
