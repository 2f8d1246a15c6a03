Imports System.Runtime.InteropServices

Namespace Addin
''' <summary>
''' The baseclass of all Addins
''' </summary>
''' <remarks></remarks>
<Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public MustInherit Class AddinBase
    Implements Interfaces.IgarleDorAddin
    Implements Interfaces.ISetDataSourceContext
    Implements Interfaces.IAddinClassInfo
    Implements Interfaces.IAddinIcon


    ''' <summary>
    ''' Provides the information for the outgoing window
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property AddinInfo As AddinClassInfo Implements Interfaces.IAddinClassInfo.AddinInfo

    ''' <summary>
    ''' Use to determine the current point in time - works backtesting proof and on non-realtimehists
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Now() As DateTime
        ' Without a data source context this is wall-clock time. Once a context is set, its
        ' CurrentTime is used, so backtests see the simulated time.
        If _DataSourceContext Is Nothing Then
            Return DateTime.Now
        Else
            Return _DataSourceContext.CurrentTime
        End If
    End Function

    Private _DataSourceContext As Data.DataSourceContext

    Public Sub SetDataSourceContext(ByVal e As Data.DataSourceContext) Implements Interfaces.ISetDataSourceContext.SetDataSourceContext
        ' Replaces any earlier context, so Now follows the most recent one.
        _DataSourceContext = New Data.DataSourceContext(e)
    End Sub

    ''' <summary>
    ''' Gets the defaiult icon - used to show that no icon has been set
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDefaultIcon() As Object
        Dim iconConverter As New Windows.Media.ImageSourceConverter
        ' The pack URI resolves against the host application's resources, so it needs that file
        ' present there.
        GetDefaultIcon = iconConverter.ConvertFromString("pack://application:,,,/Resources/Graphics/GlobalIcon.png")
    End Function

    ''' <summary>
    ''' The image used for identifying and illustrating the Addin
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property Icon As Windows.Media.ImageSource Implements Interfaces.IAddinIcon.Icon
        Get
            ' Default icon until a subclass overrides this.
            Return CType(GetDefaultIcon, Windows.Media.ImageSource)
        End Get
    End Property

    ''' <summary>
    ''' An add-in holds nothing to dispose of, so it never reports disposed.
    ''' </summary>
    Public Function IsDisposed() As Boolean Implements Interfaces.IgarleDorAddin.IsDisposed
        Return False
    End Function

    ''' <summary>
    ''' Empty by default; an add-in with a user interface overrides it.
    ''' </summary>
    Public Overridable Sub StartUpUI() Implements Interfaces.IgarleDorAddin.StartUpUI
    End Sub

  
End Class

End Namespace
