' Two-way direction choice, with Up = 0 and Down = 1.
Namespace Enums
Public Enum EnumDirection_2_Choices
    [Up]
    [Down]
End Enum

End Namespace
