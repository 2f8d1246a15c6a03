' Adds a trading context (live, practice or group) to the subscription base and offers one yes/no
' check per context.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports garleDor.Tools

Namespace Abstracts

    <Serializable()> _
    <ComVisible(True)> _
    <ClassInterface(ClassInterfaceType.AutoDual)> _
    <Bindable(False)>
    Public Class AccountSuperBase

        Inherits SubscriptionObject


#Region "Properties"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' An unset value is Live, the enum's zero member, so IsLiveAccount is true until a
        ''' constructor such as AccountGroup's changes it.
        ''' </summary>
        <Bindable(False)>
        Public Property TradingContextType As AccountSuperBase.EnumTradingContextType


        Public Enum EnumTradingContextType
            Live
            Practice
            [Group]
        End Enum


#End Region

        Public Function IsGroupedAccount() As Boolean
            Return TradingContextType = EnumTradingContextType.Group
        End Function

        Public Function IsLiveAccount() As Boolean
            Return TradingContextType = EnumTradingContextType.Live
        End Function

        Public Function IsPracticeAccount() As Boolean
            Return TradingContextType = EnumTradingContextType.Practice
        End Function

    End Class
End Namespace
