Imports System.Runtime.InteropServices
Imports garleDor.Addin.AddInOrderApplication
Imports garleDor.Abstracts
Imports garleDor.Scripting.ScriptBase
Namespace Arguments
''' <summary>
''' Arguments related to the launching of instances of visual studio and its associated script code.
''' </summary>
Public Class VisualStudioScriptEditingOptions

    ''' <summary>
    ''' Unique key associated with the scripting, used to determined which instance to update. 
    ''' </summary>
    Public Property ID As String
    ''' <summary>
    ''' Script code to be emitted in the editor system or passed around the application services. 
    ''' </summary>
    Public Property ScriptCode As String
    ''' <summary>
    ''' An integration and service type code which determines the scripting language.
    ''' </summary>
    Public Property CodeType As EnumScriptingCodeType

    ''' <summary>
    ''' Every new instance gets its own ID, so two option objects share a key only if one is
    ''' assigned afterwards.
    ''' </summary>
    Public Sub New()
        ReissueIDIfEmpty()
    End Sub

    ''' <summary>
    ''' Keeps any ID already set and only issues a new one when ID is Nothing or empty, so calling
    ''' this again never changes an existing key.
    ''' </summary>
    Public Sub ReissueIDIfEmpty()
        If String.IsNullOrEmpty(ID) Then
            ' Stores the GUID without hyphens, so the ID is 32 hexadecimal characters instead of
            ' 36.
            ID = Guid.NewGuid.ToString.Replace("-", "")
        End If
    End Sub
End Class
''' <summary>
''' Response used to navigate the project file structure for the launching of visual studio. 
''' </summary>
Public Class VisualStudioScriptEditingOptionsResponse
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The Absolute file path of the script file being loaded.
    ''' </summary>
    Public Property ScriptFilePath As String
    ''' <summary>
    ''' The runtive path of the script file relative to the project file structure.
    ''' </summary>
    Public Property ScriptFileProjectPath As String
    ''' <summary>
    ''' The root path of the project for projects that contain sub files.
    ''' </summary>
    Public Property ScriptProjectRootPath As String
    ''' <summary>
    ''' The path of the solution zip which would need to be extracted and used to launch the scripting.
    ''' </summary>
    Public Property ZipFilePath As String
    Public Property ZipFileName As String

    Public Property ProjectExtension As String

    Public Property ScriptFileName As String
    Public Property ProcessID As Integer
End Class
''' <summary>
''' Finds the current context that is being interacted with in the user interface environment. 
''' This class can be used to navigate based on asyncronous requests and not impact the environmental and security 
''' considereations of the user managementing the state outside of scripting.  
''' </summary>
Public Class AddinEditorContext
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Represents an abstraction of a market condition. An accessible class used to store important value abstractions.
    ''' A market condition represents a span of time that helps to define the consideration of value and time. 
    ''' </summary>
    Public Property Current As MarketCondition
End Class

''' <summary>
''' Arguments for ordering and using the system for broker ordering api's.
''' </summary>
<Serializable>
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ComVisible(True)>
Public Class OrderDataPointArgument
    ''' <summary>
    ''' COM clients can only create this class through a public parameterless constructor, so this
    ''' must stay.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The unique identifier for ordering the specific broker system.
    ''' </summary>
    Public Property accountID As String
    ''' <summary>
    ''' Describes the area of interest and functions associated with brokerage ordering.
    ''' </summary>
    Public Property Data_Point_Type As EnumOrderDatPointType
    ''' <summary>
    ''' Represents the Ordering context. 
    ''' </summary>
    Public Property AssociatedOrder As Order

End Class

End Namespace
