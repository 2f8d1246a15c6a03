Imports System.CodeDom.Compiler
Imports System.Runtime.InteropServices
Imports garleDor.Scripting
Namespace Global.A
    ''' <summary>
    ''' Compiles script source with the CodeDom provider of its language.
    ''' </summary>
    Friend NotInheritable Class ScriptCompiler

        Public Function CompileAssemblyFromSource(ByVal t As ScriptBase.EnumScriptingCodeType,
                                                  ByVal ProviderOptions As Dictionary(Of String, String),
                                                  ByVal p As CompilerParameters,
                                                  ByVal code As String) As CompilerResults
            Using provider As CodeDomProvider = If(t = ScriptBase.EnumScriptingCodeType.VB,
                CType(New Microsoft.VisualBasic.VBCodeProvider(ProviderOptions), CodeDomProvider),
                New Microsoft.CSharp.CSharpCodeProvider(ProviderOptions))
                ' References given by bare name are also looked up in the runtime's folder, its
                ' Facades folder and the program's own folder.
                Dim runtime As String = RuntimeEnvironment.GetRuntimeDirectory()
                p.CompilerOptions &= " /lib:""" & String.Join(",", runtime, IO.Path.Combine(runtime, "Facades"), AppDomain.CurrentDomain.BaseDirectory) & """"
                Return provider.CompileAssemblyFromSource(p, code)
            End Using
        End Function

    End Class
End Namespace
