' Stand-in for System.Windows.Interactivity.dll, which no registry here serves. It is
' empty: CompileScript lists it among a script's references, and a script compiled against it
' does not load it. Copied beside the tests (README).
