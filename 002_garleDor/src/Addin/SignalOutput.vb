' Holds the signal points an add-in produces together with the color used for their flags, and
' reports data only when at least one point exists.
Imports garleDor.Abstracts
Imports garleDor.Collections
Imports garleDor.Configuration
Imports garleDor.Interfaces

Imports System.Windows.Media
Imports garleDor.Attributes
Imports System.Runtime.InteropServices

Namespace Addin

    ''' <summary>
    ''' SignalOutput.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.AutoDual), ComVisible(True)>
    <Serializable>
    Public Class SignalOutput
        Inherits OutputTechnicalBase

        ''' <summary>
        ''' GetPropertyExtensionOutputValue checks this before it reads First and Last of Data.
        ''' </summary>
        Public Overrides Function HasData() As Boolean
            Return Data.Count > 0
        End Function
        Private _Flag_Color As Color
        Public Property Flag_Color As Color
            Get
                ' Color is a structure, so this compares against the default all-zero color; a
                ' color set explicitly to that value also reads back as yellow.
                If _Flag_Color = Nothing Then
                    _Flag_Color = Colors.Yellow
                End If
                Return _Flag_Color
            End Get
            Set(value As Color)
                _Flag_Color = value
            End Set
        End Property
        Private _Data As List(Of SignalOutputItem)
        Public Property Data As List(Of SignalOutputItem)
            Get
                Return _Data
            End Get
            Set(value As List(Of SignalOutputItem))
                _Data = value
            End Set
        End Property
        ''' <summary>
        ''' Starts with an empty list, so HasData returns False instead of failing on Nothing.
        ''' </summary>
        Sub New()
            Data = New List(Of SignalOutputItem)
        End Sub
    End Class

End Namespace
