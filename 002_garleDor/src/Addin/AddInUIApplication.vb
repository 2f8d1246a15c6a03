Imports System.Runtime.InteropServices
Imports garleDor.Arguments
Imports garleDor.Interfaces

Namespace Addin

''' <summary>
''' Facade of the host's user interface services: every call is forwarded to Master.Applications.UI.
''' </summary>
<Serializable> _
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddInUIApplication
    Inherits AddInBaseApplication
    Implements IAddInUIInterface

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' m is handed unchanged to AddInBaseApplication's constructor.
    ''' </summary>
    Public Sub New(ByVal m As Object)
        MyBase.New(m)
    End Sub

    ''' <summary>
    ''' Resolved through Master on every call and cast with CType. A host UI object that does not
    ''' implement IAddInUIInterface throws InvalidCastException at the call.
    ''' </summary>
    Private Function UIInterface() As IAddInUIInterface
        Return CType(Master.Applications.UI, IAddInUIInterface)
    End Function

    ''' <summary>
    ''' The selection comes back as a list of InputAndAddinReference items inside a DialogResponse.
    ''' </summary>
    Public Function ShowIndicatorSelector(ByVal e As IndicatorSelectorRequest) As Response.DialogResponse(Of List(Of InputAndAddinReference)) Implements IAddInUIInterface.ShowIndicatorSelector
        Return UIInterface.ShowIndicatorSelector(e)
    End Function

End Class
End Namespace
