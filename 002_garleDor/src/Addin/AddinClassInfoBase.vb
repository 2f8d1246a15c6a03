' Carries an add-in's type and its unique identifier string on top of the shared base class; both
' stay hidden from property grids and the class is exposed to COM.
Imports System.ComponentModel
Imports garleDor.Abstracts
Imports garleDor.Configuration
Imports System.Windows.Markup
Imports System.Runtime.InteropServices

Namespace Addin
    <ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
    <Serializable>
    Public Class AddinClassInfoBase
        Inherits SuperBaseAbstract
        <Browsable(False)>
        Public Property AddinType As AddinClassInfo.EnumAddinType
        <Browsable(False)>
        Public Property UniqueGUID As String
    End Class

End Namespace
