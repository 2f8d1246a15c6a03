' Describes an image for display and turns it into a WPF ImageSource, either from a file in a
' local folder or from a GDI+ bitmap held in memory. The local path is the folder and the name
' joined as plain strings. GetCachedImagePath downloads the file from URL plus name when a URL and
' a name are set and the file is absent. CreateRemoveImagePlaceHolderAsNeed keeps a text
' placeholder beside the expected image: it writes one while the image is missing and deletes it
' once the image exists.
Imports System.Net
Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Windows.Interop
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Media

Namespace Abstracts
    <Serializable()> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Runtime.InteropServices.ComVisible(True)> _
    Public NotInheritable Class ImageDisplayDetails

        Property ImageSourceMode As EnumImageSourceMode
        Enum EnumImageSourceMode
            From_Local_Path
            From_BitMap_In_Memory
        End Enum

        Property ToolTip As String

        Property ImageName As String
        Property LocalImageFolder As String
        Property URL As String

        ''' <summary>
        ''' No separator is inserted, so the folder needs a trailing one: "img\" with "a.png" gives
        ''' "img\a.png", but "img" gives "imga.png".
        ''' </summary>
        ReadOnly Property LocalImagePath As String
            Get
                Return LocalImageFolder + ImageName
            End Get

        End Property

        ReadOnly Property URLImagePath As String
            Get
                Return URL + ImageName
            End Get

        End Property

        Function URLPathExist() As Boolean
            ' VB string comparison treats Nothing and an empty string as equal, so both values
            ' must be non-empty for this to return True.
            Return URL <> Nothing AndAlso ImageName <> Nothing
        End Function

        Function LocalFileExist() As Boolean
            Return File.Exists(LocalImagePath)
        End Function
        Sub CreateRemoveImagePlaceHolderAsNeed()

            If LocalFileExist Then
                RemoveImagePlaceHolderAsNeed()
            Else
                CreateImagePlaceHolder()
            End If
        End Sub

        Private Sub CreateImagePlaceHolderIfMissing()
            ' Temp use of placeholders

            If Not LocalFileExist() Then

                CreateImagePlaceHolder()

            End If
        End Sub

        Private Sub CreateImagePlaceHolder()
            Try
                ' Write failures, such as a folder that does not exist, are ignored.
                System.IO.File.WriteAllText(GetImagePlaceHolderPath, "Remove .txt and Replace with image and it will show on input forms....TADA!! ")
            Catch ex As Exception
            End Try

        End Sub

        Private Sub RemoveImagePlaceHolder()
            Try
                If System.IO.File.Exists(GetImagePlaceHolderPath) Then
                    File.Delete(GetImagePlaceHolderPath)
                End If
            Catch ex As Exception
            End Try

        End Sub
        Private Sub RemoveImagePlaceHolderAsNeed()
            Try
                If LocalFileExist() Then
                    RemoveImagePlaceHolder()
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' The placeholder sits beside the image with ".txt" appended, e.g. "img\a.png" gives
        ''' "img\a.png.txt".
        ''' </summary>
        Private Function GetImagePlaceHolderPath() As String
            Return LocalImagePath + ".txt"
        End Function

        Function HasToolTip() As Boolean
            Return ToolTip <> Nothing
        End Function

        Function GetCachedImagePath() As String
            Try
                ' The download runs only when the file is absent, so an existing cached file is
                ' never refreshed. Download errors are swallowed and the local path is still
                ' returned, even if no file exists there.
                If URLPathExist() AndAlso LocalFileExist() = False Then
                    Using webClient As New WebClient()

                        webClient.DownloadFile(URLImagePath, LocalImagePath)
                    End Using
                End If
            Catch
            End Try
            Return LocalImagePath

        End Function
        ''' <summary>
        ''' A mode value outside the enumeration falls through to False.
        ''' </summary>
        Function CanDisplayImage() As Boolean
            Select Case ImageSourceMode
                Case EnumImageSourceMode.From_Local_Path
                    Return LocalFileExist()
                Case EnumImageSourceMode.From_BitMap_In_Memory
                    Return Bitmap IsNot Nothing
            End Select
            Return False
        End Function

        Function GetImageSource() As ImageSource
            Select Case ImageSourceMode
                Case EnumImageSourceMode.From_Local_Path
                    ' A relative folder is taken from the current directory.
                    Return New BitmapImage(New Uri(Path.GetFullPath(GetCachedImagePath)))
                Case EnumImageSourceMode.From_BitMap_In_Memory
                    ' The source holds its own copy, so the GDI bitmap is deleted once it is made.
                    Dim hBitmap As IntPtr = Bitmap.GetHbitmap
                    Try
                        Return Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromWidthAndHeight(Bitmap.Width, Bitmap.Height))
                    Finally
                        ' Because this is in a Finally block, the handle is released whether or
                        ' not the conversion throws.
                        DeleteObject(hBitmap)
                    End Try

            End Select
            ' Reached only for a mode value outside the enumeration.
            Return Nothing
        End Function


        Public Property Bitmap As System.Drawing.Bitmap

        ''' <summary>
        ''' Frees the GDI handle returned by Bitmap.GetHbitmap, which the garbage collector does not
        ''' reclaim.
        ''' </summary>
        Private Declare Function DeleteObject Lib "gdi32" (hObject As IntPtr) As Boolean


    End Class
End Namespace
