' Carries a report target, address, subject and name/value data, and renders the data as HTML. The
' constructor sets the target to Email, the enumeration's only member, and stores the address and
' the data. ToMessage copies Data into a two-column DataTable and renders it through a Web Forms
' DataGrid into an HTML string. Subject is only stored and does not appear in that output.
Imports System.Net.Mail
Imports System.Web.UI
Namespace Arguments
    <Serializable()> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class DataReportArgument
        Public Sub New(ByVal e As System.Net.Mail.MailAddress, ByVal d As Dictionary(Of String, String))
            Me.Targets = EnumTargets.Email
            Me.EmailAddress = e
            Me.Data = d

        End Sub
        Public Enum EnumTargets
            [Email]
        End Enum

        Private _Targets As EnumTargets
        Public Property Targets() As EnumTargets
            Get
                Return _Targets
            End Get
            Set(ByVal value As EnumTargets)
                _Targets = value
            End Set
        End Property

        Private _EmailAddress As MailAddress
        Public Property EmailAddress() As MailAddress
            Get
                Return _EmailAddress
            End Get
            Set(ByVal value As MailAddress)
                _EmailAddress = value
            End Set
        End Property
         
        Private _Data As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Public Property Data() As Dictionary(Of String, String)
            Get
                Return _Data
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                _Data = value
            End Set
        End Property

        Private _Subject As String = "Trading Report"
        Public Property Subject() As String
            Get
                Return _Subject
            End Get
            Set(ByVal value As String)
                _Subject = value
            End Set
        End Property

        Public Function ToMessage() As String
            ' Both Data and EmailAddress must be set. If either is Nothing the result is an empty
            ' string, even though the rendering never uses the address.
            If Me.Data IsNot Nothing AndAlso Me.EmailAddress IsNot Nothing Then
                Dim oTable As DataTable = New DataTable
                oTable.Columns.Add("Name")
                oTable.Columns.Add("Value")
                ' There is one row per entry, in the dictionary's enumeration order.
                For Each o As KeyValuePair(Of String, String) In Me.Data
                    Dim row As DataRow = oTable.NewRow()
                    Try
                        row(0) = o.Key
                        row(1) = o.Value
                    Catch ex As Exception
                    End Try
                    oTable.Rows.Add(row)
                Next


                Dim oGrid As New System.Web.UI.WebControls.DataGrid()
                Dim oTextWriter = New System.IO.StringWriter()
                Dim oHtmlWriter = New HtmlTextWriter(oTextWriter)
                oGrid.DataSource = oTable
                oGrid.DataBind()
                oGrid.RenderControl(oHtmlWriter)
                Return oHtmlWriter.InnerWriter.ToString()
            Else
                Return ""
            End If

        End Function
    End Class
End Namespace
