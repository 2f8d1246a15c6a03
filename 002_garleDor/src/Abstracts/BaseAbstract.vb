' Base entity type that gives every data object an identity rule, a lazily created GUID key, a
' dirty flag, removal marking, and copying to and from DataRow and binary streams. Identity flows
' from IsTheSame, which Equals and CompareTo call, and FilterByAccount calls CompareTo in turn. A
' subclass therefore changes matching for all of them by overriding IsTheSame or RowID. Import and
' Export exchange one string per object: Export writes Save's text, and Import feeds it back
' through LoadFromXMLPart before giving the object a new GUID.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.InteropServices
Imports garleDor.Interfaces
Namespace Abstracts
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class BaseAbstract : Inherits SuperBaseAbstract
    Implements IEqualityComparer(Of BaseAbstract)
    Implements IComparable(Of BaseAbstract)
    Implements ISubscribe

#Region " Notifications "
    ''' <summary>
    ''' Raised by MarkForRemoval after the flag is set, so handlers already see MarkedForRemoval as
    ''' True.
    ''' </summary>
    Public Event OnMarkForRemoval()

    Private _DataOwnerKey As String
    ''' <summary>
    ''' Specifies the owner of the object that originally created it.
    ''' </summary>
    <Bindable(False)>
    <Display(Description:="Specifies the owner of the object that originally created it.", AutoGenerateField:=False)>
    Public Property DataOwnerKey As String
        Get
            Return _DataOwnerKey
        End Get
        Set(value As String)
            _DataOwnerKey = value
        End Set
    End Property
#End Region


#Region "Base Interfaces"
    ''' <summary>
    ''' Delegates to x's IsTheSame, so a Nothing x throws NullReferenceException.
    ''' </summary>
    Public Overloads Function Equals(ByVal x As BaseAbstract, ByVal y As BaseAbstract) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of BaseAbstract).Equals
        Return x.IsTheSame(y)
    End Function
    ''' <summary>
    ''' Nothing hashes to 0, and any other item gets the base hash.
    ''' </summary>
    Public Overloads Function GetHashCode(ByVal e As BaseAbstract) As Integer Implements System.Collections.Generic.IEqualityComparer(Of BaseAbstract).GetHashCode
        If e Is Nothing Then
            Return 0
        End If
        Return MyBase.GetHashCode
    End Function
    ''' <summary>
    ''' Only signals equality: 0 when IsTheSame holds, otherwise -1, including for Nothing. For
    ''' example, two different accounts give -1 in both directions, so the result does not define a
    ''' sort order.
    ''' </summary>
    Public Overridable Function CompareTo(ByVal o As BaseAbstract) As Integer Implements System.IComparable(Of BaseAbstract).CompareTo
        If o Is Nothing Then Return -1
        If IsTheSame(o) Then Return 0 Else Return -1
    End Function
    ''' <summary>
    ''' The base rule compares RowID values. Subclasses such as AccountBalance replace it with their
    ''' own key.
    ''' </summary>
    Public Overridable Function IsTheSame(ByVal e As BaseAbstract) As Boolean
        Return RowID = e.RowID
    End Function
#End Region
    Public Overridable Function FilterByAccount(ByVal e As BaseAbstract) As Boolean
        Return CompareTo(e) = 0
    End Function
    <Attributes.HideDatabaseField()>
    <Display(AutoGenerateField:=False)>
    <Bindable(False)>
    Public Property MarkedForRemoval As Boolean
    Public Sub MarkForRemoval()
        MarkedForRemoval = True
        RaiseEvent OnMarkForRemoval()
    End Sub

    <Bindable(False)>
    <Display(AutoGenerateField:=False)>
    <Attributes.ShowDatabaseField()>
    <Attributes.SQLDataTypeDescription(DataType:=SqlDbType.NVarChar, Size:="36", PrimaryKey:=True, IsNullAble:=False)>
    Public Property ItemGUID As String Implements ISubscribe.ItemGUID
        Get
            ' Created on first read when unset, so every object exposes a 36-character key that
            ' fits the NVarChar(36) primary key column.
            If _ItemGUID = Nothing Then
                _ItemGUID = Guid.NewGuid.ToString
            End If
            Return _ItemGUID
        End Get
        Set(value As String)
            _ItemGUID = value
        End Set
    End Property
    Private _ItemGUID As String
    Public Overridable Sub ReIssueGUID()
        RenewGUID()
    End Sub
    Public Sub RenewGUID()
        _ItemGUID = Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Reads exactly one string, the counterpart of Export's single Write. ReIssueGUID runs after
    ''' loading, so any key restored from the text is replaced and the imported object does not
    ''' share its identity with the source.
    ''' </summary>
    Public Overridable Sub Import(e As IO.BinaryReader)
        LoadFromXMLPart(e.ReadString)
        ReIssueGUID()
    End Sub
    Public Overridable Sub Export(e As IO.BinaryWriter)
        e.Write(Save.ToString)
    End Sub

    <Bindable(False)>
    <Display(AutoGenerateField:=False)>
    Public Overridable ReadOnly Property RowID As String
        Get
            Return "RowID"
        End Get
    End Property

    <Bindable(False)>
    <Display(AutoGenerateField:=False)>
    <Attributes.HideDatabaseField()>
    Public Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
        Set(value As Boolean)
            _IsDirty = value
        End Set
    End Property
    Private _IsDirty As Boolean

    Public Overridable Function IsAnyDirty() As Boolean
        Return IsDirty
    End Function
    Public Sub MarkIsDirty()
        IsDirty = True
    End Sub

#Region "Data Row Handler"
    ''' <summary>
    ''' Fills each column from the property of the same name. Nothing becomes DBNull, and a column
    ''' whose lookup or assignment fails is skipped without stopping the rest.
    ''' </summary>
    Public Sub WriteToRow(ByVal r As DataRow)
        Dim o As Object
        For Each dc As DataColumn In r.Table.Columns
            Try
                o = GetValueByName(dc.ColumnName)
                If o Is Nothing Then o = DBNull.Value
                r(dc.ColumnName) = o
            Catch ex As Exception
            End Try
        Next
    End Sub
    Public Sub ReadFrom(ByVal r As DataRow)
        For Each dc As DataColumn In r.Table.Columns
            Try
                ' DBNull cells are skipped, which leaves the property at its current value. Lookup
                ' or conversion errors are swallowed for each column separately.
                If IsDBNull(r.Item(dc.ColumnName)) = False Then SetPropertyByName(Me, dc.ColumnName, r.Item(dc.ColumnName))
            Catch
            End Try
        Next
    End Sub
#End Region
End Class
End Namespace
