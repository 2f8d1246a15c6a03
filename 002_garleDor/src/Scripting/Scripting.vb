' Compiles C# or VB script source into assemblies and caches the results by item GUID in a shared
' concurrent dictionary. It then finds the script's main class and entry method by reflection and
' invokes that method with a connection object built from an input's order. A condition run goes
' GetConditionResult, then GetConditionResultFinal, RunScript, GetScriptType, and finally
' GetScriptTypeCompiledAssembly and CompileScript, unless the ScriptBase already carries a
' TypeAssembly, in which case compilation is skipped. Failures are collected into
' ScriptBase.Errors or a GenericResponse rather than thrown. LoadAssemblyFromFile either loads a
' DLL directly or compiles a .cs/.vb file into a DLL beside it, and Script and ScriptMC are
' ScriptBase subclasses whose copy constructors round-trip through Save/Load.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports garleDor.Abstracts
Imports garleDor.Interfaces
Imports garleDor.Response

Namespace Scripting
    Public Class ScriptingHelper

        ''' <summary>
        ''' When non-empty, CompileScript places the compiler's temporary files in this folder;
        ''' otherwise the default temp collection of CompilerParameters is used.
        ''' </summary>
        Public Shared TempScriptingsDirectory As String

        ''' <summary>
        ''' Keyed by ItemGUID, each value pairs the script's Code with its CompilerResults. It is
        ''' created lazily by CompileScript and searched by IsCodeMatch over all entries, not by
        ''' key.
        ''' </summary>
        Public Shared GlobalScripts As System.Collections.Concurrent.ConcurrentDictionary(Of String,
            Tuple(Of String, CompilerResults))

        ''' <summary>
        ''' If any argument is Nothing, it returns e (creating one if needed) with an error and runs
        ''' nothing. Otherwise it connects the connection object to the input's master script with a
        ''' request built from the associated order. It then points e.TypeAssembly at the
        ''' connection's own assembly, so GetScriptType resolves the main class there instead of
        ''' compiling.
        ''' </summary>
        Public Shared Function GetConditionResult(ByVal e As ScriptBase, i As Addin.InputBase _
                                              , ByVal ScriptInputUnconnected As Addin.AddInConnectionMCS) As ScriptBase
            If ScriptInputUnconnected Is Nothing OrElse i Is Nothing OrElse e Is Nothing Then
                If (e Is Nothing) Then
                    e = New ScriptBase
                End If
                e.Errors.Add("One of the required object(s) to script is null.")
                Return e
            End If
            Dim r As New Abstracts.MarketConditonRequestArgument(i.AssociatedOrderInfo.AssociatedOrder)
            ScriptInputUnconnected.ConnectFrom(i.garleDor.Script.Master, r)

            e.TypeAssembly = ScriptInputUnconnected.GetType.Assembly

            ' The debugger flag is cleared on i here, but on the connection object in the
            ' InputBase overload; in both cases only when the code changed and the target is a
            ' ScriptInputBase.
            If e.CodeChanged AndAlso TypeOf (i) Is Addin.ScriptInputBase Then _
                 DirectCast(i, Addin.ScriptInputBase).Debugger_ClearFlag_HasAlreadyAttachedOnceThisSession()

            Return GetConditionResultFinal(e, ScriptInputUnconnected)
        End Function

        ''' <summary>
        ''' Replaces every "//{TimeStamp}" with "// " plus the current short date and long time, and
        ''' every "''{TimeStamp}" with "''" plus the same stamp without a space. In VB, comparing
        ''' with Nothing is also true for an empty string, so both null and "" come back unchanged.
        ''' </summary>
        Public Shared Function ReplaceCodeHelpers(s As String) As String
            If s = Nothing Then Return s
            Dim stamp As String = System.DateTime.Now.ToShortDateString & " " & System.DateTime.Now.ToLongTimeString
            Dim marker As String
            marker = "//{TimeStamp}"
            If s.Contains(marker) Then s = s.Replace(marker, "// " & stamp)
            marker = "''{TimeStamp}"
            If s.Contains(marker) Then s = s.Replace(marker, "''" & stamp)
            Return s
        End Function

        ''' <summary>
        ''' Same null handling as the AddInConnectionMCS overload, but the connection object is
        ''' wired with ConnectFrom(i) alone rather than from the master script.
        ''' </summary>
        Public Shared Function GetConditionResult(ByVal e As ScriptBase, i As Addin.InputBase _
                                              , ByVal ScriptInputUnconnected As Addin.InputBase) As ScriptBase
            If ScriptInputUnconnected Is Nothing OrElse i Is Nothing OrElse e Is Nothing Then
                If (e Is Nothing) Then
                    e = New ScriptBase
                End If
                e.Errors.Add("One of the required object(s) to script is null")
                Return e
            End If
            Dim r As New Abstracts.MarketConditonRequestArgument(i.AssociatedOrderInfo.AssociatedOrder)
            ScriptInputUnconnected.ConnectFrom(i)

            e.TypeAssembly = ScriptInputUnconnected.GetType.Assembly

            If e.CodeChanged AndAlso TypeOf (ScriptInputUnconnected) Is Addin.ScriptInputBase Then _
                 DirectCast(ScriptInputUnconnected, Addin.ScriptInputBase).Debugger_ClearFlag_HasAlreadyAttachedOnceThisSession()

            Return GetConditionResultFinal(e, ScriptInputUnconnected)
        End Function

        ''' <summary>
        ''' Builds a new AddInConnectionMCS from the input's master script and order argument and
        ''' runs the script against it. There are no null checks here, and TypeAssembly is not set,
        ''' so the script's own compiled assembly is used unless e already carries one.
        ''' </summary>
        Public Shared Function GetConditionResultToAddInConnectionMCS(ByVal e As ScriptBase, i As Addin.InputBase) _
            As ScriptBase
            Dim r As New Abstracts.MarketConditonRequestArgument(i.AssociatedOrderInfo.AssociatedOrder)
            Return GetConditionResultFinal(e, New Addin.AddInConnectionMCS(i.garleDor.Script.Master, r))
        End Function

        ''' <summary>
        ''' Checks run in a fixed order: a null ScriptBase, empty Code, then CodeType still at
        ''' Select, meaning no language was chosen. Each of these sets HasSyntaxErrors and returns
        ''' without running anything. ReturnValue becomes False on any error; otherwise it holds the
        ''' data returned by the script.
        ''' </summary>
        Public Shared Function GetConditionResultFinal(ByVal e As ScriptBase,
                                                       srt As IScriptingAddInConnection) _
            As ScriptBase
            If (e Is Nothing) Then
                e = New ScriptBase
                e.HasSyntaxErrors = True
                e.Errors.Add("Null Code object")
                Return e
            End If
            If ((e.Code = Nothing)) Then
                e.HasSyntaxErrors = True
                e.Errors.Add("Empty Code Part")
                Return e
            End If
            If e.CodeType = ScriptBase.EnumScriptingCodeType.[Select] Then
                e.HasSyntaxErrors = True
                e.Errors.Add("No scripting language set.")
                Return e
            End If
            Try
                ' Errors from earlier runs of the same ScriptBase are discarded before this run,
                ' so Errors reflects only the current execution.
                e.Errors.Clear()
                ' The entry method is invoked with exactly one argument, the connection object.
                Dim r = RunScript(e, New Object() {srt})
                If (r.Errors.Any) Then
                    e.Errors.Add(r.Errors)
                    e.ReturnValue = False
                Else
                    e.ReturnValue = r.Data
                End If
            Catch ex As Exception
                e.Errors.Add(ex)
                e.ReturnValue = False
            End Try
            Return e
        End Function


        ''' <summary>
        ''' With CheckSynTaxCode False, a cached result whose code matches is returned without
        ''' compiling. With True, the source is always compiled and the result is returned without
        ''' being stored in GlobalScripts.
        ''' </summary>
        Public Shared Function CompileScript(ByVal s As ScriptBase, CheckSynTaxCode As Boolean) As GenericResponse(Of CompilerResults)

            If GlobalScripts Is Nothing Then GlobalScripts = _
                    New System.Collections.Concurrent.ConcurrentDictionary(Of String, Tuple(Of String, CompilerResults))

            ' When no entry matches, FirstOrDefault yields a default KeyValuePair whose Value is
            ' Nothing, so cached stays Nothing and compilation proceeds.
            Dim cached = GlobalScripts.FirstOrDefault(Function(g) s.IsCodeMatch(g.Value.Item1, g.Value.Item2)).Value

            If CheckSynTaxCode = False AndAlso cached IsNot Nothing Then _
                Return New GenericResponse(Of CompilerResults)(cached.Item2)

            ' GenerateInMemory is true only when OutputAssembly is empty and debug info is off.
            ' For example, with debug on it is false, so the assembly is written to a file.
            Dim oP As New CompilerParameters() With {
                .GenerateInMemory = s.OutputAssembly = Nothing AndAlso Not s.IncludeDebugInformation,
                .GenerateExecutable = False,
                .IncludeDebugInformation = s.IncludeDebugInformation,
                .TreatWarningsAsErrors = s.TreatWarningsAsErrors,
                .WarningLevel = 0
            }

            If s.IncludeDebugInformation Then
                ' /nostdlib stops the compiler from adding its default library reference, which is
                ' why mscorlib.dll is listed explicitly among the references below.
                oP.CompilerOptions = "/nostdlib"
            Else
                oP.CompilerOptions = "/optimize+ /nostdlib"
            End If
            If Not String.IsNullOrEmpty(TempScriptingsDirectory) Then _
                oP.TempFiles = New TempFileCollection(TempScriptingsDirectory)

            ' Temporary files are kept only when debug information is requested, so the generated
            ' source and symbols stay on disk alongside the debug build.
            oP.TempFiles.KeepFiles = s.IncludeDebugInformation

            oP.OutputAssembly = s.OutputAssembly

            Dim r As CompilerResults = Nothing
            ' The compiler version passed to the code provider comes from the script itself.
            Dim ProviderOptions As Dictionary(Of String, String) =
                    New Dictionary(Of String, String) From {{"CompilerVersion", s.GetCompilerVersion}}

            With oP.ReferencedAssemblies
                .Add("mscorlib.dll")
                .Add("System.dll")
                .Add("System.Core.dll")
                .Add("System.Windows.Forms.dll")
                .Add("Microsoft.VisualBasic.dll")
                .Add("Microsoft.CSharp.dll")

                .Add("ralviVo.dll")
                .Add("System.ComponentModel.DataAnnotations.dll")
                .Add("System.Net.Http.dll")
                .Add("System.IO.dll")
                .Add("System.Linq.dll")
                .Add("System.Data.dll")
                .Add("System.Drawing.dll")
                .Add("System.Management.dll")
                .Add("System.Xml.Linq.dll")
                .Add("System.Xml.dll")
                .Add("System.ServiceModel.dll")
                .Add("System.Management.dll")
                .Add("System.Runtime.Serialization.dll")
                .Add("System.Web.dll")
                .Add("System.Web.Services.dll")
                .Add("System.Data.DataSetExtensions.dll")
                .Add("System.Xaml.dll")
                .Add("System.Windows.Interactivity.dll")

                ' Each extra reference is skipped when its file name after the last backslash is
                ' already referenced; for example, a path ending in "\System.dll" is dropped
                ' because "System.dll" is in the default list. Any exception here is swallowed,
                ' leaving the default references only.
                If s.ReferencedAssemblies.Count > 0 Then
                    Try
                        oP.ReferencedAssemblies.AddRange(
                            s.ReferencedAssemblies.ToArray().Where(Function(f) Not oP.ReferencedAssemblies.Contains(f.Substring(f.LastIndexOf("\") + 1))).ToArray)
                    Catch ex As Exception

                    End Try

                End If

            End With
            Try
                Dim Compiler As New A.ScriptCompiler()

                ' FinalExecutedCode is what gets compiled, with the language selected by CodeType.
                r = Compiler.CompileAssemblyFromSource(s.CodeType, ProviderOptions, oP, s.FinalExecutedCode)
                ' Syntax-check calls and null results return here before the cache is touched; a
                ' null result is turned into an error response.
                If r Is Nothing OrElse CheckSynTaxCode Then
                    If (r Is Nothing) Then Return New GenericResponse(Of CompilerResults)(New Exception("Compiler returned no results"))
                    Return New GenericResponse(Of CompilerResults)(r)
                End If
                With CType(GlobalScripts, IDictionary(Of String, Tuple(Of String, CompilerResults)))
                    ' At most one entry per ItemGUID, replaced in one step; the stored code is
                    ' s.Code, while the compiled text is s.FinalExecutedCode.
                    .Item(s.ItemGUID) = New Tuple(Of String, CompilerResults)(s.Code, r)
                End With
                Return New GenericResponse(Of CompilerResults)(GlobalScripts(s.ItemGUID).Item2)
            Catch ex As Exception
                Return New GenericResponse(Of CompilerResults)(ex)
            End Try
        End Function

        ''' <summary>
        ''' Picks the first method whose name contains ScriptEntryFunctionName (a substring match)
        ''' and invokes it with a Nothing target, so the method must be Shared. A GenericResponse(Of
        ''' Object) returned by the script is passed through as is; any other value is wrapped in
        ''' Data. A missing method causes a NullReferenceException, which is recorded in the errors
        ''' like any other exception.
        ''' </summary>
        Public Shared Function RunScript(ByVal s As ScriptBase, args As Object()) As GenericResponse(Of Object)
            Dim g = New GenericResponse(Of Object)
            Try
                Dim p = GetScriptType(s)
                Dim n As String = ScriptBase.ScriptEntryFunctionName
                If p.HasErrors() Then
                    g.AddError(p.Errors)
                Else
                    Dim tmp As Object = p.Data.GetMethods().FirstOrDefault(Function(m) m.Name.Contains(n)).Invoke(Nothing, args)
                    If (TypeOf (tmp) Is GenericResponse(Of Object)) Then
                        g = CType(tmp, GenericResponse(Of Object))
                    Else
                        g.Data = tmp
                    End If
                End If
            Catch ex As Exception
                g.Errors.Add(ex)
            End Try
            Return g
        End Function


        ''' <summary>
        ''' Unlike RunScript, this uses GetMethod with the exact name. If that name is missing or
        ''' ambiguous, the resulting exception is swallowed and Nothing is returned instead of a
        ''' response.
        ''' </summary>
        Public Shared Function GetParameters(s As ScriptBase) As GenericResponse(Of Reflection.ParameterInfo())
            Try
                Dim p = GetScriptType(s)
                If p.HasErrors() Then Return New GenericResponse(Of Reflection.ParameterInfo())(p.Errors)
                Dim m As System.Reflection.MethodInfo = p.Data.GetMethod(ScriptBase.ScriptEntryFunctionName)
                Return New GenericResponse(Of Reflection.ParameterInfo())(m.GetParameters())
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Creates the named type with a case-insensitive lookup; it returns Nothing for a null
        ''' assembly or for any exception.
        ''' </summary>
        Public Shared Function LoadAddin(ByVal a As System.Reflection.Assembly, ByVal FullNameSpaceClassName As String) _
            As Object
            Try
                If (a Is Nothing) Then Return Nothing
                Return a.CreateInstance(FullNameSpaceClassName, True)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function LoadAssemblyFromFile(fullPath As String) As GenericResponse(Of System.Reflection.Assembly)
            Return LoadAssemblyFromFile(fullPath, Nothing)
        End Function

        ''' <summary>
        ''' Any path not ending in .cs or .vb is loaded directly as an assembly. Source files are
        ''' compiled with every DLL in their folder referenced. The output is fullPath &amp;
        ''' ".Main.DLL" unless DLLPAth is given; for example, "Rules.cs" becomes
        ''' "Rules.cs.Main.DLL".
        ''' </summary>
        Public Shared Function LoadAssemblyFromFile(fullPath As String, DLLPAth As String) As _
            GenericResponse(Of System.Reflection.Assembly)
            Dim g = New GenericResponse(Of System.Reflection.Assembly)
            Try
                If Not (fullPath.ToLower.EndsWith(".cs") OrElse fullPath.ToLower.EndsWith(".vb")) Then
                    g.Data = Reflection.Assembly.LoadFrom(fullPath) : Return g
                End If
                '.Net compiler
                Dim rs As New ScriptBase
                If IO.File.Exists(fullPath) Then
                    Addin.AddinFromFileHelper.CleanVersions(fullPath)
                    Dim di As New IO.FileInfo(fullPath)
                    With rs
                        .Code = IO.File.ReadAllText(fullPath)
                        .CodeType = If(fullPath.ToLower.EndsWith(".cs"), ScriptBase.EnumScriptingCodeType.CSharp, ScriptBase.EnumScriptingCodeType.VB)
                        .ExecutionType = ScriptBase.EnumExecutionType.Full_Code
                        If System.IO.Directory.GetFiles(di.Directory.FullName, "*.dll").Any Then _
                            .ReferencedAssemblies.AddRange(IO.Directory.GetFiles(di.Directory.FullName, "*.dll"))
                        If DLLPAth = Nothing Then .OutputAssembly = fullPath & ".Main.DLL" _
                        Else .OutputAssembly = DLLPAth
                    End With
                    ' If the output DLL already exists, it is loaded as is and the source is not
                    ' compiled again.
                    If (IO.File.Exists(rs.OutputAssembly)) Then _
                    g.Data = System.Reflection.Assembly.LoadFrom(rs.OutputAssembly) : Return g

                    ' Select Case 1 always enters its single case; it exists so that Exit Select
                    ' can leave the block early once compiler errors have been written.
                    Select Case 1
                        Case 1
                            Dim res = CompileScript(rs)
                            ' Response errors and each compiler error, formatted as "Line n :
                            ' text", are gathered and written one per line, each with its time, to
                            ' fullPath & ".CompilerError.txt". A failure to write that file is
                            ' added to the errors as well.
                            If res.Errors.HasErrors OrElse res.Data.Errors.HasErrors Then
                                g.Errors.AddRange(res.Errors)
                                If res.Data IsNot Nothing Then _
                                    For Each c As CompilerError In res.Data.Errors : g.Errors.Add(New Exception(String.Format("Line {0} : {1}", c.Line, c.ErrorText))) : Next
                                Try
                                    IO.File.WriteAllText(fullPath & ".CompilerError.txt", String.Join("",
                                                                                           g.Errors.Select(
                                                                                               Function(ef) ef.Created.ToLongTimeString & " " & ef.Problem.ToString & vbCrLf).ToArray))
                                Catch ex As Exception
                                    g.Errors.Add(ex)
                                End Try
                                Exit Select
                            End If
                            Try
                                g.Data = res.Data.CompiledAssembly
                            Catch ex As Exception
                                g.Errors.Add(ex)
                            End Try
                    End Select
                Else
                    g.Errors.Add("File doesn't exist " & fullPath)
                End If

            Catch ex As Exception
                g.Errors.Add(ex)
            End Try
            Return g
        End Function

        ''' <summary>
        ''' Compiles with the cache enabled, so matching code that is already in GlobalScripts is
        ''' not recompiled.
        ''' </summary>
        Public Shared Function CompileScript(ByVal s As ScriptBase) As GenericResponse(Of CompilerResults)
            Return CompileScript(s, False)
        End Function

        ''' <summary>
        ''' A preset TypeAssembly, such as the one GetConditionResult assigns, is used directly;
        ''' otherwise the script is compiled or fetched from the cache first. In both cases the main
        ''' class is looked up by ScriptMainClassTypename.
        ''' </summary>
        Public Shared Function GetScriptType(s As ScriptBase) As GenericResponse(Of Type)
            Try
                'dont need to compile if already done
                If s.TypeAssembly IsNot Nothing Then _
                    Return New GenericResponse(Of Type)(s.TypeAssembly. _
                                                        GetType(ScriptBase.ScriptMainClassTypename))

                Dim r = GetScriptTypeCompiledAssembly(s)
                If (r.HasErrors()) Then Return New GenericResponse(Of Type)(r.Errors)
                Return New GenericResponse(Of Type)(r.Data.GetType(ScriptBase.ScriptMainClassTypename))
            Catch ex As Exception
                Return New GenericResponse(Of Type)(ex)
            End Try
        End Function


        ''' <summary>
        ''' Errors in the response take precedence. Compiler errors are reported, each formatted as
        ''' "Line n : text", only when the response itself has none; otherwise Data holds the
        ''' compiled assembly.
        ''' </summary>
        Public Shared Function GetScriptTypeCompiledAssembly(s As ScriptBase) As GenericResponse(Of Reflection.Assembly)
            Dim g = New GenericResponse(Of Reflection.Assembly)
            Try
                Dim r = CompileScript(s)
                If r Is Nothing Then
                    g.Errors.Add("Nothing Compiled.")
                ElseIf r.Errors.Count > 0 OrElse r.Data.Errors.Count > 0 Then
                    If r.Errors.Count > 0 Then
                        g.Errors.Add(r.Errors)
                    Else
                        For Each c As CompilerError In r.Data.Errors
                            g.Errors.Add(New Exception(String.Format("Line {0} : {1}", c.Line, c.ErrorText)))
                        Next
                    End If
                Else
                    g.Data = r.Data.CompiledAssembly
                End If


            Catch ex As Exception
                g.Errors.Add(ex)
            End Try
            Return g
        End Function

    End Class

    ''' <summary>
    ''' Exposed to COM with a dual class interface. The copy constructor copies e by saving it and
    ''' loading the saved state into the new instance.
    ''' </summary>
    <Serializable>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <Bindable(True)>
    Public Class Script
        Inherits ScriptBase

        Public Sub New(e As ScriptBase)
            Load(e.Save())
        End Sub

        Public Sub New()
        End Sub
    End Class

    <Serializable>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.AutoDual)>
    <Bindable(True)>
    Public Class ScriptMC
        Inherits ScriptBase

        Public Sub New(e As ScriptBase)
            Load(e.Save())
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' True only when the watch mode is Watch_File_While_Scripting_And_Execution and
        ''' WatchScriptFile is neither Nothing nor empty.
        ''' </summary>
        Public Function WatchesFileWhileExecuting() As Boolean
            Return WatchMode = ScriptBase.EnumScriptWatcherMode.Watch_File_While_Scripting_And_Execution AndAlso WatchScriptFile <> Nothing
        End Function
    End Class
End Namespace
