Imports System.Windows.Media

Namespace Extensions
''' <summary>
''' Round-trips WPF colors through ColorConverter text, so the output of Serialize can be passed
''' back to FromSerialize to rebuild the color.
''' </summary>
Friend Class ColorHelper

#Region " METHODS "
    Public Shared Function Serialize(ByVal c As Color) As String
        Dim cc As New ColorConverter()
        Return cc.ConvertToString(c)
    End Function

    ''' <summary>
    ''' Unparsable text throws. A null result gives transparent black.
    ''' </summary>
    Public Shared Function FromSerialize(ByVal p As Color, ByVal s As String) As Color
        ' The shared parser also accepts color names and hex forms, so the input need not come
        ' from Serialize.
        Dim result As Object = ColorConverter.ConvertFromString(s)
        Return If(result Is Nothing, New Color(), CType(result, Color))
    End Function
#End Region

End Class
End Namespace
