' An abstract, serializable and COM-visible signal-input configuration that adds identity and
' learning-limit settings to the inherited signal input. Its full identity has two parts: a GUID
' string set from outside, and a brain ID that by default is the inherited Symbol. GetFullUniqueID
' joins the two parts.
Imports System
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports System.Runtime.InteropServices
Imports garleDor.Attributes
Imports garleDor.Rules

Namespace AIRS.Trading.Addin

    ''' <summary>
    '''     Base Configuration Signal Input
    ''' </summary>
    <Serializable>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    Public MustInherit Class AIRS_SignalInputBase
        Inherits garleDor.Addin.SignalInput

        <HideFormMember>
        <Display(Description:="An unique GUID preferably that matches the UniqueGUID property of the main signal class. See AddinInfo.")>
        Public Property UniqueGUID As String

        Public Overridable ReadOnly Property UniqueBrainID As String
            Get
                ' Subclasses may override this, but by default two inputs with the same GUID and
                ' Symbol get the same full ID.
                Return Symbol
            End Get
        End Property

        <GeneratesCustomListOnDataForm>
        Public Overridable Property BrainDisplayTitle As String

        Public Overridable Property Timeout_Time_In_Minutes As Integer = 10
        Public Overridable Property Max_Learning_Interations As Integer = 2000
        Public Overridable Property Target_Error_Threshold As Decimal = 0.01D

        <HideFormMember>
        Public Property Ping_Timeout_Time_In_Minutes As Integer = 15

        <Display(Description:="A combined ID generated from UniqueGUID and UniqueBrainID.")>
        Public Function GetFullUniqueID() As String
            ' Example: UniqueGUID "abc" and Symbol "X" give "abc_X"; an unset GUID concatenates as
            ' empty, giving "_X".
            Return Me.UniqueGUID & "_" & Me.UniqueBrainID
        End Function

    End Class
End Namespace
