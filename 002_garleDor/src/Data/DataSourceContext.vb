Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Addin

Namespace Data
''' <summary>
''' The time an add-in computes in, and whether its data is live or replayed for back- or
''' forward-testing.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class DataSourceContext : Inherits SuperSubBaseAbstract

    Public Sub New()
    End Sub

    Public Sub New(e As DataSourceContext)
        If e IsNot Nothing Then CopyFrom(e)
    End Sub

    Public Property Route As AddInDataApplication.EnumDataSourceRoute

    Private _CurrentTime As Date
    ''' <summary>
    ''' Now, when live or while no time was set.
    ''' </summary>
    Public Property CurrentTime As Date
        Get
            If Route = AddInDataApplication.EnumDataSourceRoute.Live OrElse _CurrentTime = Date.MinValue Then Return Now
            Return _CurrentTime
        End Get
        Set(value As Date)
            _CurrentTime = value
        End Set
    End Property

    Public ReadOnly Property CurrentDayStartTime As Date
        Get
            Return MarketMath.IntraDayStartTime(CurrentTime)
        End Get
    End Property

    Public ReadOnly Property CurrentDayEndTime As Date
        Get
            Return MarketMath.IntraDayEndTime(CurrentTime)
        End Get
    End Property

End Class
End Namespace
