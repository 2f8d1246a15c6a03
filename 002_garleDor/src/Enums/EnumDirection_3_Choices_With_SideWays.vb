' Direction with a Sideways case; Up and Down keep the values 0 and 1 of the two-choice enum.
Namespace Enums
Public Enum EnumDirection_3_Choices_With_SideWays
    [Up]
    [Down]
    [Sideways]
End Enum

End Namespace
