' Abstract base for a sentiment entry: a titled, annotated value tied to an event date and a
' market focus span. Every member is overridable. By default there is no context menu and the item
' may move on both axes.
Imports System.Runtime.InteropServices

Namespace Addin
<Serializable, ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public MustInherit Class SentimentBaseItem
    Inherits Abstracts.SuperBaseAbstract
    Public Sub New()
    End Sub

    Public Overridable Property Title As String
    Public Overridable Property Notes As String
    Public Overridable Property Value As Decimal
    Public Overridable ReadOnly Property ContextMenu As System.Windows.Forms.ContextMenu
        Get
            Return Nothing
        End Get
    End Property
    Public Overridable Property EventDate As Date = Now
    ''' <summary>
    ''' Defaults to one day.
    ''' </summary>
    Public Overridable Property Marketfocus As TimeSpan = New TimeSpan(1, 0, 0, 0)

    Public Overridable ReadOnly Property CanMoveY As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CanMoveX As Boolean
        Get
            Return True
        End Get
    End Property
End Class

End Namespace
