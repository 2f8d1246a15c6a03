Imports System.Windows

Namespace Addin
''' <summary>
''' The baseclass of all Program Addins
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class ProgramBase
    Inherits AddinBase

    ''' <summary>
    ''' Called to run the program
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function RunProgram(ByVal e As ProgramInput) As ProgramOutput
        ' Default returns an empty output, so a program that does not override this still hands
        ' back a result.
        Return New ProgramOutput
    End Function

End Class
''' <summary>
''' The output of a run of a Program
''' ''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class ProgramOutput
    Inherits OutputBase

End Class


End Namespace
