' Gives the assembly's string and object resources through one cached ResourceManager for the base
' name garleDor.Resources, plus a culture setting that callers can store for resource lookups.
Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
    Friend Module MyResource
        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' The manager is created on the first read only, and later reads reuse the same
                ' stored instance instead of building a new one.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' The base name plus the assembly that contains this module identify which
                    ' embedded resource set the manager reads.
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("garleDor.Resources", GetType(MyResource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' Stays Nothing until a caller assigns a culture through the setter.
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module

End Namespace
