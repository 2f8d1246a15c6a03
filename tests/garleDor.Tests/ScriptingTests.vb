Imports System.Threading
Imports garleDor.Addin
Imports garleDor.Interfaces
Imports garleDor.IOUtil
Imports garleDor.Scripting

Public Class ScriptingTests

    ''' <summary>
    ''' Each call makes a new folder named with a GUID in "N" format (32 hex digits, no hyphens), so
    ''' tests running side by side never share source or DLL files.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim d = Path.Combine(Path.GetTempPath(), "garleDorScripting_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Polls every 100 ms for up to 10 seconds, then checks once more so a condition that turns
    ''' true at the deadline still passes; on timeout it returns False so the caller's Assert.True
    ''' fails.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until = DateTime.Now.AddSeconds(10)
        While Not condition() AndAlso DateTime.Now < until
            Thread.Sleep(100)
        End While
        Return condition()
    End Function

    <Fact>
    Public Sub CSharpScriptIsCompiledRunAndReturnsItsValue()
        Dim s As New ScriptBase("int x = 6; return x * 7;", ScriptBase.EnumScriptingCodeType.CSharp)
        ' The wrapper imports the garleDor namespaces and takes an AddInConnectionMCS.
        s.ReferencedAssemblies.Add(GetType(ScriptBase).Assembly.Location)
        ' The single Nothing is the one argument the wrapper passes in, and this script never
        ' reads it.
        Dim r = ScriptingHelper.RunScript(s, New Object() {Nothing})
        ' Joining each error's Problem puts the compiler text into the failure message.
        Assert.False(r.HasErrors, String.Join(" | ", r.Errors.Select(Function(e) e.Problem)))
        ' 6 * 7 = 42, compared with Data as a boxed Integer.
        Assert.Equal(42, r.Data)
    End Sub

    <Fact>
    Public Sub VBScriptIsCompiledRunAndReturnsItsValue()
        ' Lines are separated by vbLf; 2.5 + 4 + 7.25 = 13.75, and doubled that is 27.5.
        Dim s As New ScriptBase("Dim t As Decimal = 0" & vbLf & "For Each v As Decimal In {2.5D, 4D, 7.25D} : t += v : Next" & vbLf & "Return t * 2", ScriptBase.EnumScriptingCodeType.VB)
        Assert.True(s.IsValid)
        s.ReferencedAssemblies.Add(GetType(ScriptBase).Assembly.Location)
        Dim r = ScriptingHelper.RunScript(s, New Object() {Nothing})
        Assert.False(r.HasErrors, String.Join(" | ", r.Errors.Select(Function(e) e.Problem)))
        ' Data is an Object, so CDec makes the comparison Decimal to Decimal.
        Assert.Equal(27.5D, CDec(r.Data))
    End Sub

    <Fact>
    Public Sub ScriptWithSyntaxErrorReturnsTheCompilerError()
        ' The operand after "*" is missing, so the compile step fails before anything runs.
        Dim s As New ScriptBase("return 6 * ;", ScriptBase.EnumScriptingCodeType.CSharp)
        Dim r = ScriptingHelper.RunScript(s, New Object() {Nothing})
        ' A failed compile leaves Data as Nothing and reports through Errors.
        Assert.Null(r.Data)
        ' Line 13 is the user's line inside the generated class (8 usings, class and method heads).
        Assert.Contains(r.Errors, Function(e) e.Problem.StartsWith("Line 13 : "))
    End Sub

    <Fact>
    Public Sub CSharpAddinFileIsCompiledLoadedAndCreated()
        Dim file = Path.Combine(NewFolder(), "Greeter.cs")
        IO.File.WriteAllText(file, "namespace Shop { public class Greeter { public string Hello() { return ""hi""; } } }")
        Dim a = ScriptingHelper.LoadAssemblyFromFile(file)
        Assert.False(a.HasErrors, String.Join(" | ", a.Errors.Select(Function(e) e.Problem)))
        ' The compiled DLL is written beside the source, named as the source path plus
        ' ".Main.DLL".
        Assert.True(IO.File.Exists(file & ".Main.DLL"))
        ' The lowercase name still has to find Shop.Greeter, so the test depends on LoadAddin
        ' matching the full type name whatever its case.
        Dim addin As Object = ScriptingHelper.LoadAddin(a.Data, "shop.greeter")
        ' Because addin is typed As Object, Hello is bound late.
        Assert.Equal("hi", addin.Hello())
    End Sub

    <Fact>
    Public Sub AddinFileThatDoesNotCompileReportsWhy()
        Dim file = Path.Combine(NewFolder(), "Broken.cs")
        ' The semicolon after "return 1" is missing.
        IO.File.WriteAllText(file, "namespace Desk { public class Broken { public int X() { return 1 } } }")
        Dim a = ScriptingHelper.LoadAssemblyFromFile(file)
        Assert.Null(a.Data)
        Assert.Contains(a.Errors, Function(e) e.Problem.StartsWith("Line 1 : "))
        ' The same errors are also written to the source path plus ".CompilerError.txt".
        Assert.Contains("Line 1 : ", IO.File.ReadAllText(file & ".CompilerError.txt"))
    End Sub

    <Fact>
    Public Sub ScriptFileWatcherReloadsTheChangedScript()
        Dim f As New FileInfo(Path.Combine(NewFolder(), "Script.cs"))
        IO.File.WriteAllText(f.FullName, "return 1;")
        ' The watcher starts after the first write, so only the second write counts as a change.
        Dim w As New ScriptFileWatcherReferenence("owner", f)
        IO.File.WriteAllText(f.FullName, "//{TimeStamp}" & vbLf & "return 2;")
        Assert.True(WaitFor(Function() w.Code IsNot Nothing AndAlso w.Code.EndsWith("return 2;")))
        ' The file starts with the literal "//{TimeStamp}", but the loaded code must start with
        ' "// ".
        Assert.StartsWith("// ", w.Code)
        ' This is the only test that deletes its folder.
        Directory.Delete(f.DirectoryName, True)
    End Sub

    <Fact>
    Public Sub AddinFromFileHelperReloadsTheChangedAddin()
        Dim dir = NewFolder()
        ' Every DLL beside the add-in source is referenced, so the SDK goes beside it.
        IO.File.Copy(GetType(AddinBase).Assembly.Location, Path.Combine(dir, "garleDor.dll"))
        Dim file = Path.Combine(dir, "Reloadable.cs")
        ' Braces are doubled for String.Format, and {0} becomes the version that Version()
        ' returns.
        Dim source = "public class Reloadable : garleDor.Addin.AddinBase, garleDor.Interfaces.IAddinFromFileWithUpdate {{" &
            " public override garleDor.Addin.AddinClassInfo AddinInfo {{ get {{ return null; }} }}" &
            " public garleDor.Addin.AddinBase LoadedAddinState {{ get; set; }} public bool FileHasChanged {{ get; set; }}" &
            " public garleDor.Addin.AddinFromFileHelper FileWatcher {{ get; set; }} public string Version() {{ return ""{0}""; }} }}"
        IO.File.WriteAllText(file, String.Format(source, "v1"))
        ' The type has no namespace, so its bare name is the lookup key.
        Dim addin As IAddinFromFileWithUpdate = ScriptingHelper.LoadAddin(ScriptingHelper.LoadAssemblyFromFile(file).Data, "Reloadable")
        addin.FileWatcher = New AddinFromFileHelper(addin, file)
        IO.File.WriteAllText(file, String.Format(source, "v2"))
        ' A reload shows up as LoadedAddinState being set to an instance compiled from the v2
        ' source.
        Assert.True(WaitFor(Function() addin.LoadedAddinState IsNot Nothing))
        Assert.True(addin.FileHasChanged)
        ' Version is not on the interface, so CObj makes the call late bound.
        Assert.Equal("v2", CObj(addin.LoadedAddinState).Version())
    End Sub

End Class
