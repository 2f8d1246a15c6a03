' Stand-in for ralviVo.dll, an assembly of the host platform that is not to be had here. It is
' empty: CompileScript lists it among a script's references, and a script compiled against it
' does not load it. Copied beside the tests (README).
