' Maps a symbol to an alias with its tick size, multiplier and type text, and can carry one
' attached object that is saved and restored with it as a child XML element.
Imports System
Imports System.ComponentModel
Namespace Abstracts
    Public Class SymbolMapping
        Inherits SuperBaseAbstract

        Sub New()
            MyBase.New()
        End Sub
        Sub New(x As XElement)
            MyBase.New()
            Load(x)
        End Sub
        Public Property AliasSymbolName As String
        Public Property MinTick As Decimal = 0.01D
        Public Property Multiplier As Decimal = 1D
        Public Property SecType As String
        Public Property AutoSymbolHelper As String
        Public Property DataType As String
        Public Property DataObject As Object

        ''' <summary>
        ''' Records the object's full type name so Load can recreate an instance of it.
        ''' </summary>
        Public Sub AppendDataObject(ByVal o As Object)
            DataType = o.GetType.FullName
            Me.DataObject = o

        End Sub

        Public Overrides Function Save() As XElement
            Dim e = MyBase.Save
            If Not DataObject Is Nothing Then
                e.Add(SaveShallow(DataObject))
            End If
            Return e
        End Function
        Public Overrides Sub Load(ByVal e As XElement)
            MyBase.Load(e)
            ' Any child element makes Load recreate the object from DataType and fill it from the
            ' first child; errors are swallowed, so the mapping still loads without it.
            If e.Elements.Any Then
                Try
                    Me.DataObject = CreateObjectInstance(DataType)

                    Me.Load(e.Elements.First, Me.DataObject)
                Catch
                End Try
            End If
        End Sub
    End Class
End Namespace
