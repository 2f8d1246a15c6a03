' Holds one entry of an order book side: price, size, MMID, a timestamp and an index position. It
' is built either from a position index or by loading an XElement through the base class.
Imports System.Runtime.InteropServices
Imports garleDor.Interfaces

Namespace Abstracts
<Serializable()>  _
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<System.ComponentModel.Bindable(True)> Public NotInheritable Class LOBSide
    Inherits SuperSubBaseAbstract
    Implements I_IsTheSame(Of LOBSide)


    Public Sub New(ePosition As Integer)
        SetPosition(ePosition)
    End Sub

    Public Sub New(e As XElement)
        MyBase.Load(e)
    End Sub


    Sub SetPosition(ePosition As Integer)
        Position = ePosition
    End Sub

    ''' <summary>
    ''' Time is left out of the comparison, so two entries stamped at different moments still match
    ''' when position, price, size and MMID agree.
    ''' </summary>
    Public Overloads Function IsTheSame(t As LOBSide) As Boolean Implements I_IsTheSame(Of LOBSide).IsTheSame
        Return t.Position = Position AndAlso t.Price = Price AndAlso t.Size = Size AndAlso t.MMID = MMID
    End Function

    Public Property Price As Decimal
    Public Property Size As Long
    Public Property Time As Date = Now
    Public Property MMID As String


    ReadOnly Property HasPosition As Boolean
        Get
            Return Me.Position > -1
        End Get
    End Property

    ''' <summary>
    ''' -1 marks "no position", which HasPosition tests against. The XElement constructor does not
    ''' call SetPosition itself.
    ''' </summary>
    Public Property Position As Integer = -1

    Public Enum EnumLOBSideType As Integer
        Ask_Side = 0
        Bid_Side = 1
    End Enum

End Class
End Namespace
