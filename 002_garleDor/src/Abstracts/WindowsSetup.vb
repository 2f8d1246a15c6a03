Imports System.Runtime.InteropServices
Namespace Abstracts
<Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public NotInheritable Class WindowsSetup
    ''' <summary>
    ''' These are public fields, not properties, and their defaults describe a resizable 500 by 500
    ''' window that stays inside its parent and is saved to the layout.
    ''' </summary>
    Public Width As Decimal = 500
    Public Height As Decimal = 500
    Public CanResize As Boolean = True
    Public IsMaximized As Boolean
    Public RemainInsideParent As Boolean = True
    Public SavesToLayout As Boolean = True
    ''' <summary>
    ''' Minimum sizes default to zero unless set.
    ''' </summary>
    Public MinWidth As Decimal
    Public MinHeight As Decimal
    Public Title As String
    Public AllowOnlyOnePerLayoutView As Boolean
    Public ItemGUID As String
End Class
End Namespace
