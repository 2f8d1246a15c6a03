' Holds two lists of property names, one for properties shown on a data form and one for
' properties hidden. AddToogleType fills the lists and Invert swaps them. Names are not
' deduplicated, and the same name can appear in both lists.
Imports System
Imports System.Collections.Generic
Imports System.Linq

Namespace Rules

    <Serializable>
    Public NotInheritable Class DataFormDisplayRule

        Public HideProperties As New List(Of String)
        Public ShowProperties As New List(Of String)

        Public Sub New()

        End Sub

        Public Sub Invert()
            ' Copies are taken first because both lists are cleared before refilling; for example,
            ' Show [A] and Hide [B, C] become Show [B, C] and Hide [A].
            Dim HideProp As New List(Of String)
            HideProp.AddRange(ShowProperties.ToList)

            Dim ShowProp As New List(Of String)
            ShowProp.AddRange(HideProperties.ToList)

            ShowProperties.Clear()
            HideProperties.Clear()

            HideProperties.AddRange(HideProp)
            ShowProperties.AddRange(ShowProp)
        End Sub

        ''' <summary>
        ''' When IfTrue is True every name goes to ShowProperties, and otherwise to HideProperties;
        ''' the string overload does the same for a single name.
        ''' </summary>
        Public Sub AddToogleType(PropertiesToShow As List(Of String), IfTrue As Boolean)
            If IfTrue Then
                ShowProperties.AddRange(PropertiesToShow)
            Else
                HideProperties.AddRange(PropertiesToShow)
            End If
        End Sub

        Public Sub AddToogleType(PropertiesToShow As String, IfTrue As Boolean)
            If IfTrue Then
                ShowProperties.Add(PropertiesToShow)
            Else
                HideProperties.Add(PropertiesToShow)
            End If
        End Sub

    End Class

End Namespace
