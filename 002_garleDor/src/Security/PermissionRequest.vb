Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports garleDor.Generics
Imports garleDor.Abstracts
Imports garleDor.Interfaces

Namespace Security


''' <summary>
''' An alert asking for permission. Both constructors stamp the creation time, set expiry 24 hours
''' later and set high mail priority.
''' </summary>
<Serializable> <ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)> <Bindable(True)>
Public NotInheritable Class PermissionRequest
    Inherits BaseAbstract
    Implements IAlert

    Public Sub New(PRT As EnumRequestType)
        DateCreate = Now
        ' Now is read separately from DateCreate, so Expires can exceed DateCreate plus 24 hours
        ' by a few ticks. Created at 09:00, it expires at about 09:00 the next day.
        Expires = Now.AddHours(24)
        AlertPriority = Net.Mail.MailPriority.High

        PermissionRequestType = PRT
    End Sub

    ''' <summary>
    ''' PermissionRequestType stays 0 here, which is No_Permission_Required.
    ''' </summary>
    Public Sub New()
        DateCreate = Now
        Expires = Now.AddHours(24)
        AlertPriority = Net.Mail.MailPriority.High
    End Sub

#Region "Enums"

    Enum EnumOrigin
        Robot_Order
    End Enum


    Enum EnumPermissionState
        None_Required
        Required
        Requested
        Granted
        Denied
        TimedOut
    End Enum

    Enum EnumRequestType
        ''' <summary>
        ''' The first two values come from EnumPermissionState, 0 and 1. The email kinds are set
        ''' directly to 5 and 6.
        ''' </summary>
        No_Permission_Required = EnumPermissionState.None_Required
        By_Alert_Message_Box = EnumPermissionState.Required
        By_Email = 5 '' By 3rd Party NOT by Ordering Party
        By_Email_And_Message_Box = 6 ''Combination
    End Enum

#End Region

#Region "Public Properties"

    Public Property PermissionRequestType As EnumRequestType

    Public Property AlertSourceID As String Implements Interfaces.IAlert.AlertSourceID
    Public Property DateCreate As Date Implements Interfaces.ITimeSensitive.DateCreate

    Public Property Expires As Date Implements Interfaces.IAlert.Expires
    Public Property AlertTitle As String Implements Interfaces.IAlert.AlertTitle


    Public Property Origin As EnumOrigin

    Public Property PermissionEmailTo As String


    Public Property AccountID As String Implements Interfaces.IAlert.AccountID
    Public Property AlertPriority As System.Net.Mail.MailPriority Implements Interfaces.IAlert.AlertPriority

#End Region


    Public Function IsEmailType() As Boolean
        ' By_Email_And_Message_Box makes both this check and IsAlertBoxType return True.
        Return PermissionRequestType = EnumRequestType.By_Email OrElse PermissionRequestType = EnumRequestType.By_Email_And_Message_Box
    End Function

    Public Function IsAlertBoxType() As Boolean
        Return PermissionRequestType = EnumRequestType.By_Alert_Message_Box OrElse PermissionRequestType = EnumRequestType.By_Email_And_Message_Box
    End Function

    Friend Function RequiresPermission() As Boolean
        ' Friend restricts callers to this assembly. Any value other than 0 returns True,
        ' including values with no enum member.
        Return PermissionRequestType <> (EnumRequestType.No_Permission_Required)
    End Function
End Class

End Namespace
