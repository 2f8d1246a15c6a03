' Sets when an add-in's weighting applies: always, only when its conditions evaluate true, or only
' when they evaluate false.
Namespace Interfaces
Public Enum EnumAddin_Weighting_Behavior
    Apply_Weighting_Normally
    Apply_Weighting_Only_If_Conditions_Are_True
    Apply_Weighting_Only_If_Conditions_Are_False
End Enum

End Namespace
