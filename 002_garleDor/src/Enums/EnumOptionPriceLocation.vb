' Where an option's strike sits against the price: at, in or out of the money.
Namespace Enums
Public Enum EnumOptionPriceLocation
    [At_The_Money]
    [In_The_Money]
    [Out_The_Money]
End Enum

End Namespace
