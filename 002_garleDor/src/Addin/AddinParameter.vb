Imports garleDor.Abstracts

Namespace Addin
    ''' <summary>
    ''' Name and description of one add-in setting, filled by AddParameters and saved under
    ''' "Parameters".
    ''' </summary>
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class AddinParameter : Inherits SuperBaseAbstract

        ''' <summary>
        ''' Holds one setting as two string properties, each reading and writing its own private
        ''' field with no checks or conversion.
        ''' </summary>
        Private _Name As String
        ''' <summary>
        ''' The setter stores whatever it is given, including Nothing or an empty string, and the
        ''' getter returns it unchanged.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing until Description is set, because nothing in this class assigns it
        ''' earlier.
        ''' </summary>
        Private _Description As String
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
    End Class
End Namespace
