' Attribute describing a SQL column: its SqlDbType, nullability (default True), primary key and
' identity flags, and a size.
Imports garleDor.Abstracts
Imports System.Data.SqlDbType
Imports System.Runtime.InteropServices

Namespace Attributes
<System.Serializable()>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class SQLDataTypeDescriptionAttribute
    Inherits Attribute

    Public Property IsNullAble As Boolean = True

    Public Property DataType As System.Data.SqlDbType

    Public Property PrimaryKey As Boolean

    Private _size As String

    Public Property Size As String
        Get
            ' VB's = treats Nothing like an empty string, so an unset or empty size falls back:
            ' NVarChar gives "50", any other type gives Nothing.
            Return If(_size = Nothing,
                      If(DataType = System.Data.SqlDbType.NVarChar, "50", Nothing),
                      _size)

        End Get
        Set(value As String)
            _size = value
        End Set
    End Property

    Public Property IDENTITY As Boolean

    Public Function HasSize() As Boolean
        ' Identity columns never report a size, even when one is set.
        Return Size <> Nothing AndAlso Not IDENTITY
    End Function

    Public Function IsIDENTITY() As Boolean
        Return IDENTITY
    End Function
End Class
End Namespace
