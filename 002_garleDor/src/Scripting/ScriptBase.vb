' Holds a user script with its language and compiler settings, and turns it into compilable
' source. FinalExecutedCode decides whether Code is used as it stands or wrapped by
' GetFinalScriptText in a garleDorScript class whose RunScript function takes an
' AddInConnectionMCS named garleDor and returns object. IsValid checks the code before use.
' IsCodeMatch and RemoveGeneratedSourceFile take CompilerResults from a compile step. One tells
' whether a compiled assembly still fits the code, and the other deletes source files left beside
' that assembly.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
<Serializable>
<System.ComponentModel.Bindable(True)>
Public Class ScriptBase
    Inherits Abstracts.BaseAbstract
    Public CodeChanged As Boolean
    Public Property Runtime_Mode As Addin.AddInConnectionBase.EnumRuntimeMode

    Private _Code As String
    Private _CodeType As EnumScriptingCodeType
    Private _ReferencedAssemblies As List(Of String)

    Public Function IsDebugMode() As Boolean
        Return Me.Runtime_Mode <> Addin.AddInConnectionBase.EnumRuntimeMode.Normal
    End Function

    Public ReadOnly Property FinalExecutedCode As String
        Get
            ' In VB, comparing a string with Nothing treats an empty string as Nothing, so both
            ' null and empty code fall through to the final Return Nothing under Unknown.
            Select Case Me.ExecutionType
            Case EnumExecutionType.Unknown
                If _Code <> Nothing Then
                    ' Both names are matched as case-sensitive substrings anywhere in the text.
                    ' Code that names both is taken as a complete program, and any other code is
                    ' wrapped.
                    If _Code.Contains("garleDorScript") And _Code.Contains("RunScript") Then
                        Return _Code
                    End If
                    Return Me.GetFinalScriptText()
                End If
            Case EnumExecutionType.Full_Code
                ' Full_Code passes Code through untouched, including Nothing.
                Return _Code
            Case EnumExecutionType.Script_Part
                Return Me.GetFinalScriptText()
            End Select
            Return Nothing
        End Get
    End Property

    Public Property ExecutionType As EnumExecutionType
    Public Property HasSyntaxErrors As Boolean
    Public Property ReturnValue As Object

    Public Property CodeType As EnumScriptingCodeType
        Get
            Return _CodeType
        End Get
        Set(value As EnumScriptingCodeType)
            _CodeType = value

' The field is stored before NotifyChange runs, so anything it triggers reads the new value.
NotifyChange("CodeType")

        End Set
    End Property
    Public Property Code As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
NotifyChange("Code")
        End Set
    End Property
    Public ReadOnly Property ReferencedAssemblies As List(Of String)
        Get
            ' The list is created on first read, so callers can Add to it directly and never
            ' receive Nothing.
            If _ReferencedAssemblies Is Nothing Then
                _ReferencedAssemblies = New List(Of String)
            End If
            Return _ReferencedAssemblies
        End Get
    End Property
    Public Property OutputAssembly As String
    Public Property TypeAssembly As System.Reflection.Assembly

    Public Property WatchMode As EnumScriptWatcherMode
    Public Property WatchScriptFile As String
    Public Property IncludeDebugInformation As Boolean
    Public Property TreatWarningsAsErrors As Boolean
    Public Property LastChanged As DateTime
    Public Overrides Function IsValid() As Boolean
        ' Errors is cleared first so each call reports only this run's findings. ApplyRules then
        ' adds its own errors before the script-specific checks.
        Errors.Clear()
        ApplyRules()
        Me.HasSyntaxErrors = False
        ' Only the missing-return case marks HasSyntaxErrors; empty code is reported but leaves it
        ' False.
        If Code = Nothing Then
            Errors.Add("Script code is empty.")
        ElseIf Code.IndexOf("return", StringComparison.OrdinalIgnoreCase) < 0 Then
            Errors.Add("Code must contain 'return' and return true/false data type.")
            Me.HasSyntaxErrors = True
        End If
        ' Select is the enum's first value and the default, so a script whose language was never
        ' chosen fails here.
        If CodeType = EnumScriptingCodeType.Select Then
            Errors.Add("Code language type not set.")

        End If
        Return Not Errors.HasErrors
    End Function
    ''' <summary>
    ''' Returns the class name that GetFinalScriptText writes and FinalExecutedCode searches for, so
    ''' these must stay in step.
    ''' </summary>
    Public Shared Function ScriptMainClassTypename() As String
        Return "garleDorScript"
    End Function
    Public Shared Function ScriptEntryFunctionName() As String
        Return "RunScript"
    End Function
    ''' <summary>
    ''' Each name becomes a using line for C# or an Imports line for VB at the top of the generated
    ''' wrapper.
    ''' </summary>
    Private Function ScriptImportNames() As List(Of String)
        Return New List(Of String) From
            {"garleDor.Abstracts",
            "garleDor.Addin",
            "garleDor.Attributes",
            "garleDor.Interfaces",
            "garleDor.Scripting",
            "garleDor.Tools",
            "garleDor.Data",
            "System"}
    End Function

    Public Sub New()

    End Sub
    Public Sub New(ByVal e As ScriptBase)
        ' Copies through a Save and Load round trip of the base class's serialized form.
        Me.Load(e.Save)
    End Sub
    Public Sub New(ByVal c As String, ct As EnumScriptingCodeType)
        Me.CodeType = ct

        Me.Code = c
    End Sub

    Public Enum EnumScriptingCodeType
        ''' <summary>
        ''' Brackets are needed because Select is a VB keyword. As value 0, it means no language
        ''' chosen.
        ''' </summary>
        [Select]
        CSharp
        VB
    End Enum

    Public Enum EnumExecutionType
        Unknown
        Full_Code
        Script_Part
    End Enum

    Public Enum EnumScriptWatcherMode
        Watch_File = 1
        Watch_File_While_Scripting_And_Execution = 2
        ''' <summary>
        ''' Dont_Watch_File is 0, so it is the default for WatchMode.
        ''' </summary>
        Dont_Watch_File = 0

    End Enum


    Public Shared Function GetValidCodeSample(ByVal e As EnumScriptingCodeType) As String
        Dim s As String = ""

        Select Case e
        Case EnumScriptingCodeType.VB

            s = s.Replace("//", "'")
            s &= "// garleDor VB.NET Scripting Example " & vbCrLf
            s &= "// Setup Main garleDor Scripting Object" & vbCrLf
            s &= " Dim x as garleDor.Addin.AddInConnectionMCS = garleDor    " & vbCrLf
            s &= "   " & vbCrLf
            s &= "// Place additional logic here" & vbCrLf
            s &= "   " & vbCrLf
            s &= "// return a Boolean type" & vbCrLf
            s &= "return x.Data.Quote('GOOG').totalVolume = 0 " & vbCrLf
            ' The VB sample is written with // comments and single-quoted strings. Quotes must
            ' become double quotes before // becomes ', or the new comment marks would also turn
            ' into quotes.
            s = s.Replace("'", """")
            s = s.Replace("//", "'")

        Case EnumScriptingCodeType.CSharp
            s &= "// garleDor C# Scripting Example " & vbCrLf
            s &= "// Setup Main garleDor Scripting Object" & vbCrLf
            s &= "garleDor.Addin.AddInConnectionMCS x = garleDor;" & vbCrLf
            s &= "   " & vbCrLf
            s &= "// Place additional logic here" & vbCrLf
            s &= "   " & vbCrLf
            s &= "// return a Boolean type" & vbCrLf
            s &= "return x.Data.Quote('GOOG').totalVolume == 0;" & vbCrLf
            ' Turns 'GOOG' into "GOOG" so the C# sample holds a string literal.
            s = s.Replace("'", """")

        Case EnumScriptingCodeType.Select
            s = "Please select scripting language."
        End Select
        Return s
    End Function

    Public Function GetVersionInfo() As String
        Dim s As String = ""
        s &= "// garleDor Script Version 2.0" & vbCrLf
        s &= "// Selvinor Software, LLC." & vbCrLf
        s &= "// All Rights Reserved. " & vbCrLf
        s &= "// C# and VB.Net syntax supported " & vbCrLf
        Return s
    End Function
    Friend Function IsCodeMatch(CodeString As String, c As CompilerResults) As Boolean
        ' Because of VB's Nothing comparison, an empty Code and an empty CodeString also return
        ' False here.
        If Me.Code = Nothing AndAlso CodeString = Nothing Then Return False
        If c Is Nothing Then Return False
        ' The match is true only when the texts are ordinally equal and, if debug information is
        ' wanted, the results name an assembly file. For example, equal text with
        ' IncludeDebugInformation False matches even with an empty PathToAssembly.
        Return (String.CompareOrdinal(Me.Code, CodeString) = 0 AndAlso (Not Me.IncludeDebugInformation OrElse Not String.IsNullOrEmpty(c.PathToAssembly)))
    End Function

    Public Enum EnumCompilerVersion
        v4_0
        v4_5
        v4_6
    End Enum
    Public Property CompilerVersion As EnumCompilerVersion
    Friend Function GetCompilerVersion() As String
        ' Turns the enum name into a version string, for example v4_5 gives "v4.5".
        Return Me.CompilerVersion.ToString.Replace("_", ".")
    End Function
    Private Function GetFinalScriptText() As String
        Dim ImportNames As List(Of String)
        ImportNames = Me.ScriptImportNames()
        Dim s As String = Nothing
        ' User code is pasted verbatim as the body of RunScript, so it must supply its own return.
        ' A CodeType of Select leaves the result Nothing.
        Select Case Me.CodeType
        Case EnumScriptingCodeType.CSharp

            'colect import string
            For Each ImportI In ImportNames
                s &= String.Format("using {0};", ImportI) & vbCrLf
            Next
            'add main function entry point
            s &= "public class garleDorScript" & vbCrLf
            s &= "{" & vbCrLf
            s &= "public static object RunScript(AddInConnectionMCS garleDor)" & vbCrLf
            s &= "{" & vbCrLf
            'Add actual user code
            s &= Me.Code & vbCrLf
            s &= "}" & vbCrLf
            s &= "}" & vbCrLf
        Case EnumScriptingCodeType.VB

            'colect import string
            For Each ImportI In ImportNames
                s &= String.Format("Imports {0}", ImportI) & vbCrLf
            Next


            s &= "Public Class garleDorScript" & vbCrLf
            s &= "Public Shared Function RunScript(garleDor as AddInConnectionMCS) As object" & vbCrLf
            'Add actual user code
            s &= Me.Code & vbCrLf
            s &= "End Function" & vbCrLf
            s &= "End Class" & vbCrLf

        End Select
        ImportNames = Nothing
        Return s

    End Function
    ''' <summary>
    ''' This is used to erase the source file from the assembly to stop the compiler from warning
    ''' that the same file exist in two places.  (to avoid resolve merge conflict from the same file
    ''' name but two different rooted locations in the disk.  '''' 
    ''' </summary>
    ''' <param name="r"></param>
    ''' <remarks></remarks>
    Friend Sub RemoveGeneratedSourceFile(r As CompilerResults)
        ' The outer Try swallows any failure, and the inner one lets the .cs pass run even if the
        ' .vb pass throws.
        Try
            If Not String.IsNullOrEmpty(r.PathToAssembly) Then
                Dim exts As New List(Of String)
                exts.Add(".vb")
                exts.Add(".cs")
                For Each Ext In exts
                    Try
                        Dim fi As New IO.FileInfo(r.PathToAssembly)
                        ' Takes the first file in the assembly's folder whose name ends with the
                        ' extension, whichever file that is. So each call deletes at most one .vb
                        ' and one .cs file.
                        Dim sourceFile As IO.FileInfo = fi.Directory.GetFiles.FirstOrDefault(Function(i) i.Name.EndsWith(Ext))
                        If Not sourceFile Is Nothing Then
                            IO.File.Delete(sourceFile.FullName)
                        End If
                    Catch ex As Exception

                    End Try

                Next
            End If
        Catch : End Try
    End Sub

    Public Function HasCode() As Boolean
        ' An empty string counts as no code under VB's Nothing comparison.
        Return _Code <> Nothing
    End Function

End Class
End Namespace
