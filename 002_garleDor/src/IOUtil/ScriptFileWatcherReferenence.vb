Imports System.IO


Namespace IOUtil

Public Class ScriptFileWatcherReferenence
    Inherits FileWatcherReferenence


    Public Sub New()

    End Sub

    Public Sub New(ByVal ownerGUID As String, f As FileInfo)
        MyBase.New(ownerGUID, f)

    End Sub

    Private _Code As String
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal value As String)
            _Code = value
        End Set
    End Property

    ''' <summary>
    ''' Any exception during reload is swallowed; because Code is assigned only after both the read
    ''' and ReplaceCodeHelpers succeed, a failed reload keeps the previous code.
    ''' </summary>
    Public Overrides Sub FileChanged(sender As Object, e As System.IO.FileSystemEventArgs)
        Try
            LoadScript()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub LoadScript()
        ' The whole watched file is read and passed through ReplaceCodeHelpers before it is
        ' stored. Neither constructor calls this, so Code stays Nothing until it is called or the
        ' file changes.
        Code = Scripting.ScriptingHelper.ReplaceCodeHelpers(System.IO.File.ReadAllText(Me.File.FullName))
    End Sub

End Class
End Namespace
