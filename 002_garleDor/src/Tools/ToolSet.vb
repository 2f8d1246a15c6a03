' Groups shared helpers for the WPF client: disposal that never throws, file-dialog filter
' strings, enum name checks, a SHA-256 based 64-bit hash, loading XML and text from resources,
' colour arithmetic, saving a visual as an image, Base64 text encoding and query-string parsing.
' The filter helpers chain from an object to its type name, then to a DialogFilter, then to the
' final string. SaveToImage picks an encoder and hands it to SaveUsingEncoder. CleanGrid relies on
' Dispose for each child, and GetProtocolAndHost, the one non-shared function, builds on
' GetCurrentUri.
Imports System.IO
Imports System.ServiceModel
Imports System.Text
Imports System.Windows.Markup
Imports System.Xml

Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows
Imports Microsoft.VisualBasic
Imports System.Net


Namespace Tools


<Serializable()> _
<System.Runtime.InteropServices.ComVisible(True)> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public NotInheritable Class ToolSet


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Disposes anything that implements IDisposable and ignores Nothing and other objects. It also
    ''' swallows any exception thrown by Dispose, so callers can pass arbitrary values.
    ''' </summary>
    Public Shared Sub Dispose(e As Object)
        Try
            If e IsNot Nothing AndAlso TypeOf e Is IDisposable Then
                Dim d As IDisposable = e
                d.Dispose()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses the runtime type's short name, so an instance of a type named Chart yields "garleDor
    ''' Chart |*.ids_Chart". e must not be Nothing.
    ''' </summary>
    Public Shared Function DialogFilterFromObject(e As Object) As String

        Return GetgarleDorTypeDialogFilter(e.GetType.Name)

    End Function

    ''' <summary>
    ''' Only the part after the last dot is kept, so "a.b.abc" gives "*.abc" described as "garleDor
    ''' abc".
    ''' </summary>
    Public Shared Function GetgarleDorTypeDialogFilter(e As String) As String

        Dim s As String = e

        If s.Contains(".") Then
            s = s.Substring(s.LastIndexOf(".")).Replace(".", "")
        End If

        Return GetgarleDorDialogFilter(New Abstracts.DialogFilter("*." & s, "garleDor " & s))

    End Function

    Public Shared Function GetgarleDorDialogFilter(e As Abstracts.DialogFilter) As String

        ' Every dot in the pattern becomes ".ids_", so "*.abc" turns into "garleDor abc
        ' |*.ids_abc".
        Return String.Format("{0} |{1}", e.Description, e.ExtensionFilter.Replace(".", ".ids_"))

    End Function
    ''' <summary>
    ''' Uses the same "description |pattern" layout as GetgarleDorDialogFilter but leaves the
    ''' pattern unchanged, so "*.txt" stays "*.txt".
    ''' </summary>
    Public Shared Function GetNormalialogFilter(e As Abstracts.DialogFilter) As String

        Return String.Format("{0} |{1}", e.Description, e.ExtensionFilter)

    End Function

    ''' <summary>
    ''' deteremine if the property  of the datacontext is of type enum  of the givent TYPE is an
    ''' actual defintion of the enum
    ''' </summary>
    Public Shared Function EnumIsDefined(t As Type, n As String) As Boolean

        ' In Visual Basic, comparing a string with Nothing is also true for "", so an empty name
        ' returns False as well.
        If n = Nothing Then
            Return False

        ElseIf t.IsEnum Then

            ' Both sides are upper-cased, so "greater_than" matches a member named Greater_Than.
            Return t.GetEnumNames.Any(Function(i) i.ToUpper = n.ToUpper)

        Else
            Return False

        End If

    End Function


    Public Shared Function GetInt64HashCode(strText As String) As Int64
        Dim hashCode As Int64 = 0
        ' Nothing or empty input returns 0 without hashing.
        If (Not [String].IsNullOrEmpty(strText)) Then
            'Unicode Encode Covering all characterset
            Dim byteContents As Byte() = Encoding.Unicode.GetBytes(strText)
            Dim hash As System.Security.Cryptography.SHA256 = New System.Security.Cryptography.SHA256CryptoServiceProvider()
            Dim hashText As Byte() = hash.ComputeHash(byteContents)
            '32Byte hashText separate
            'hashCodeStart = 0~7  8Byte
            'hashCodeMedium = 8~15  8Byte
            'hashCodeEnd = 24~31  8Byte
            'and Value
            Dim hashCodeStart As Int64 = BitConverter.ToInt64(hashText, 0)
            Dim hashCodeMedium As Int64 = BitConverter.ToInt64(hashText, 8)
            Dim hashCodeEnd As Int64 = BitConverter.ToInt64(hashText, 24)
            ' Bytes 16 to 23 of the digest take no part in the result.
            hashCode = hashCodeStart Xor (hashCodeMedium Or hashCodeEnd)
        End If
        Return hashCode
    End Function


    Public Shared Sub ShowHideRowDefinition(ByVal r As System.Windows.Controls.RowDefinition, ByVal v As System.Windows.Visibility, ByVal openSize As System.Windows.GridLength, ByVal closedSize As System.Windows.GridLength)

        ' Hidden and Collapsed both get closedSize.
        If v = Visibility.Visible Then
            r.Height = openSize
        Else
            r.Height = closedSize
        End If

    End Sub

    Public Shared Sub CleanGrid(g As Grid)

        ' Each child is disposed before the collection is cleared; children that are not
        ' IDisposable are simply removed.
        For Each child In g.Children
            Dispose(child)
        Next

        g.Children.Clear()

    End Sub

    Public Shared Function GetImage(e As String) As Object

        ' e is a path below Resources/Graphics in the application's own resources, and the
        ' converter returns an ImageSource typed as Object.
        Return New ImageSourceConverter().ConvertFromString(String.Format("pack://application:,,,/Resources/Graphics/{0}", e))

    End Function

    Public Shared Function LoadAttribute(e As XElement, key As String) As String

        ' A missing attribute returns Nothing, while a present but empty one returns "".
        If e.Attribute(key) Is Nothing Then
            Return Nothing
        Else
            Return e.Attribute(key).Value
        End If

    End Function

    Public Shared Function LoadAttribute(e As XElement, key As String, DefaultValue As String) As String

        ' Unlike the overload above, a missing attribute returns DefaultValue.
        If e.Attribute(key) Is Nothing Then
            Return DefaultValue
        Else
            Return e.Attribute(key).Value
        End If

    End Function

    Public Shared Function LoadXML(localresource As String, a As System.Reflection.Assembly) As XDocument

        Dim stream As System.IO.Stream
        ' localresource must be the full manifest resource name of the given assembly; an unknown
        ' name gives Nothing, and the method then returns Nothing.
        stream = a.GetManifestResourceStream(localresource)

        If stream Is Nothing Then
            Return Nothing
        Else
            Dim reader As XmlReader = XmlReader.Create(stream)
            Dim document As XDocument = XDocument.Load(reader)
            reader.Close()
            stream.Close()
            stream = Nothing
            Return document
        End If

    End Function

    Public Shared Function LoadXML(localresource As String) As XDocument

        ' localresource is a relative URI into the application's own resources.
        Dim stream As System.IO.Stream = Application.GetResourceStream(New Uri(localresource, UriKind.Relative)).Stream
        Dim reader As XmlReader = XmlReader.Create(stream)
        Dim document As XDocument = XDocument.Load(reader)
        reader.Close()
        stream.Close()
        Return document

    End Function

    Public Shared Function LoadLocalStringResource(localresource As String) As String

        Dim ResourceStream As Windows.Resources.StreamResourceInfo = Application.GetResourceStream(New Uri(localresource, UriKind.Relative))
        ' Reads the whole resource as text, using StreamReader's default encoding detection.
        Dim reader As StreamReader = New StreamReader(ResourceStream.Stream)
        Dim text As String = reader.ReadToEnd()
        reader.Close()
        ResourceStream = Nothing
        Return text


    End Function

    Public Shared Function ForceColorRange(e As Int32) As Int32

        ' Clamps to the byte range, so 300 gives 255 and -20 gives 0.
        If e > 255 Then e = 255
        If e < 0 Then e = 0
        Return e

    End Function

    Public Shared Function GetDarkerColor(ByVal c As System.Windows.Media.Color, ByVal amount As Int32) As System.Windows.Media.Color

        ' The sign of amount is ignored and it is always subtracted. With R at 10 and amount 30 or
        ' -30, R becomes 10 - 30 = -20, which is clamped to 0. Alpha is kept.
        amount = Math.Abs(amount) * -1
        Return Color.FromArgb(c.A, ForceColorRange(c.R + amount), ForceColorRange(c.G + amount), ForceColorRange(c.B + amount))


    End Function

    Public Shared Function GetFadedColor(ByVal c As System.Windows.Media.Color, ByVal amount As Int32) As System.Windows.Media.Color

        ' amount becomes the alpha channel, and CByte raises OverflowException for values outside
        ' 0 to 255.
        Return Color.FromArgb(CByte(amount), c.R, c.G, c.B)

    End Function

    Public Shared Function ColorAdjust(ByVal c As System.Windows.Media.Color, ByVal Alpha As Byte) As System.Windows.Media.Color
        Return Color.FromArgb(Alpha, c.R, c.G, c.B)
    End Function

    Public Shared Function FromHTMLColor(ByVal HexColor As String) As System.Windows.Media.Color
        ' Uses alpha 255, so the colour is fully opaque.
        Return FromHTMLColor(HexColor, CByte(255))
    End Function

    Public Shared Function FromHTMLColor(ByVal HexColor As String, ByVal Alpha As Byte) As System.Windows.Media.Color
        ' Reads fixed positions, so HexColor must start with the six hex digits: "FF8000" gives R
        ' 255, G 128, B 0. A leading "#" is not skipped.
        Dim r As Byte = CByte(Val("&H" & Mid(HexColor, 1, 2)))
        Dim g As Byte = CByte(Val("&H" & Mid(HexColor, 3, 2)))
        Dim b As Byte = CByte(Val("&H" & Mid(HexColor, 5, 2)))

        Return Color.FromArgb(Alpha, r, g, b)
    End Function

    Public Shared Function SplitWordByCase(e As String) As String

        Return SplitWordByCase(e, True)

    End Function

    ''' <summary>
    ''' Inserts a space before every capital letter, so "MyWordList" becomes " My Word List", with a
    ''' leading space.
    ''' </summary>
    Public Shared Function SplitWordByCase(e As String, TitleCaseResult As Boolean) As String

        'split the string by its capital letters
        Return System.Text.RegularExpressions.Regex.Replace(e, "([A-Z])", " $1")


    End Function

    Public Function GetProtocolAndHost() As String

        Dim targeturi As String = GetCurrentUri.AbsoluteUri
        Dim uristep1 As String = targeturi.Replace("://", "xxx")
        targeturi = targeturi.Substring(0, uristep1.IndexOf("/"))

        If uristep1.Contains("/") Then
            targeturi = targeturi.Substring(0, uristep1.IndexOf("/"))
        End If

        If targeturi.EndsWith("/") Then
            targeturi.Substring(0, targeturi.IndexOf("/"))
        End If

        Return targeturi

    End Function

    Public Shared Function SaveToImage(visual As FrameworkElement, fileName As String, f As EnumImageType) As Boolean

        ' Picks the encoder for the requested format; the rendering and writing are shared in
        ' SaveUsingEncoder.
        Select Case f
            Case EnumImageType.BMP
                Return SaveUsingEncoder(visual, fileName, New BmpBitmapEncoder)

            Case EnumImageType.JPG
                Return SaveUsingEncoder(visual, fileName, New JpegBitmapEncoder)

            Case EnumImageType.PNG
                Return SaveUsingEncoder(visual, fileName, New PngBitmapEncoder)
        End Select


        ' Any other value returns False without writing a file.
        Return False

    End Function

    Public Shared Function SaveUsingEncoder(visual As FrameworkElement, fileName As String, encoder As BitmapEncoder) As Boolean
        Try
            ' Renders at the element's current ActualWidth and ActualHeight, at 96 DPI, in
            ' premultiplied 32-bit BGRA.
            Dim bitmap As RenderTargetBitmap = New RenderTargetBitmap(visual.ActualWidth, visual.ActualHeight, 96, 96, PixelFormats.Pbgra32)
            bitmap.Render(visual)

            Dim frame As BitmapFrame = BitmapFrame.Create(bitmap)

            encoder.Frames.Add(frame)

            ' File.Create overwrites any existing file of that name.
            Using stream As FileStream = File.Create(fileName)
                encoder.Save(stream)
            End Using

            Return True

        Catch ex1 As Exception

        End Try


        ' Reached after any exception in rendering, encoding or writing, so failures show up only
        ' as False.
        Return False

    End Function


    Public Shared Function GetCurrentUri() As Uri

        ' An attached debugger selects the fixed local development address; otherwise the fixed
        ' public one is used.
        If System.Diagnostics.Debugger.IsAttached Then
            Return New Uri("http://localhost:62440/clientbin/whatever.xap")
        Else
            Return New Uri("http://www.vendor.example/clientbin/whatever.xap")
        End If

    End Function

    Public Shared Function Encode(u As String) As String

        ' Base64 of the UTF-8 bytes reduces arbitrary text to a small ASCII alphabet before HTML
        ' encoding.
        u = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(u))

        ' Encode the string to avoid Illegal characters
        Return WebUtility.HtmlEncode(u)

    End Function

    ''' <summary>
    ''' Undoes Encode in reverse order; input that is not valid Base64 after HTML decoding makes
    ''' FromBase64String throw FormatException.
    ''' </summary>
    Public Shared Function Decode(u As String) As String

        ' Decode the encoded string
        u = WebUtility.HtmlDecode(u)

        ' Decode the Encoded string
        Dim bytes = Convert.FromBase64String(u)
        u = Text.Encoding.UTF8.GetString(bytes, 0, bytes.Length)

        Return u

    End Function

    Public Shared Function ParseQuerystring(e As String) As Generic.Dictionary(Of String, String)

        ' Only the text after the first "?" is parsed; without a "?", the whole string is treated
        ' as the query.
        If e.Contains("?") Then
            e = e.Substring(e.IndexOf("?") + 1)
        End If

        Dim result As New Generic.Dictionary(Of String, String)
        Dim parts = e.Split("&"c)

        For Each it In parts
            ' Only the first two "=" pieces are used, so "page?x=1&y=2" gives x to 1 and y to 2,
            ' and "k=a=b" stores "a". A part without "=" throws IndexOutOfRangeException,
            ' including the single empty part from "". A repeated key throws ArgumentException,
            ' and values are not URL-decoded.
            result.Add(it.Split("="c)(0), it.Split("="c)(1))
        Next

        Return result

    End Function

    Public Enum EnumImageType
        JPG

        BMP

        PNG

    End Enum

End Class

End Namespace
