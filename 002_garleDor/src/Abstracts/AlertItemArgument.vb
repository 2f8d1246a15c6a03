' Pairs an alert target with an alert sound as two public fields, both enums declared on
' AlertItem.
Namespace Abstracts
<SerializableAttribute()>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
<System.Runtime.InteropServices.ComVisible(True)>
Public NotInheritable Class AlertItemArgument
        Public AlertTarget As AlertItem.EnumAlertTarget
        Public AlertSound As AlertItem.EnumSounds

    End Class
End Namespace
