' Exposes a Decimal weighting and an EnumAddin_Weighting_Behavior value, and both properties are
' read-write.
Imports System
Imports System.ComponentModel.DataAnnotations

Namespace Interfaces

    Public Interface ISupportStrategyWeighting

        Property Addin_Weighting As Decimal

        Property Addin_Weighting_Behavior As EnumAddin_Weighting_Behavior

    End Interface
End Namespace
