' Declares a serializable, COM-visible class whose only member is an enumeration of activity kinds
' numbered 1 to 17. The kinds cover live and practice order outcomes, system start and shut down,
' robot switching, permission requests and internet connection changes.
Imports garleDor.Data

Namespace Abstracts
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    Public Class ActivityEvent
        Public Enum EnumActivityEventType
            Order_Placed = 1
            Order_Filled = 2
            Order_Rejected_Or_Cancelled = 3

            ''' <summary>
            ''' The practice values mirror the three live order values above, plus one extra value
            ''' for removing practice orders.
            ''' </summary>
            Practice_Order_Placed = 4
            Practice_Order_Filled = 5
            Practice_Order_Rejected_Or_Cancelled = 6
            Practice_Orders_Removed = 7

            System_StartUp = 8
            System_Shut_Down = 9


            Robot_System_On = 10
            Robot_System_Off = 11
            Close_Robot_Position = 12

            Permission_Requested = 13
            Permission_Granted = 14
            Permission_Denied = 15

            Internet_Connected = 16
            Internet_Disconnected = 17
        End Enum


    End Class

End Namespace
