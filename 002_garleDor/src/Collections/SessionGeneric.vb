' A string-keyed dictionary wrapper that the session types build on. The default Item property
' reads with a fallback and writes by insert-or-replace. CopyFrom merges another session through
' that same setter. InnerList exposes the live dictionary that Session.Save iterates.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts

Namespace Collections

    <Serializable>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    Public Class SessionGeneric(Of T)
        Inherits BaseAbstract

        Private _List As Dictionary(Of String, T) = New Dictionary(Of String, T)

        Public Overloads Function ContainsKey(key As String) As Boolean
            Return _List.ContainsKey(key)
        End Function

        ''' <summary>
        ''' Reading a missing key returns DefaultValue without storing it; for example, s("a", 5) on
        ''' an empty session returns 5 and the count stays 0. Writing an existing key replaces its
        ''' value rather than throwing, and keys match case-sensitively under the default comparer.
        ''' </summary>
        Default Public Overloads Property Item(key As String, Optional DefaultValue As T = Nothing) As T
            Get
                If _List.ContainsKey(key) Then
                    Return _List(key)
                Else
                    Return DefaultValue
                End If
            End Get
            Set(value As T)
                If _List.ContainsKey(key) Then
                    _List(key) = value
                Else
                    _List.Add(key, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the same dictionary object, not a copy, so changes made through it change the
        ''' session.
        ''' </summary>
        Public ReadOnly Property InnerList As Dictionary(Of String, T)
            Get
                Return _List
            End Get
        End Property

        Public Overloads Function HasData() As Boolean
            Return _List.Count > 0
        End Function

        Public Overloads Sub Clear()
            _List.Clear()
        End Sub

        ''' <summary>
        ''' Keys from e overwrite matching keys here and other keys are kept; a Nothing or empty e
        ''' leaves this session unchanged.
        ''' </summary>
        Public Sub CopyFrom(e As SessionGeneric(Of T))
            If e IsNot Nothing AndAlso e.HasData Then

                For Each kvp In e.InnerList
                    Me.Item(kvp.Key) = kvp.Value
                Next
            End If
        End Sub

    End Class


End Namespace
