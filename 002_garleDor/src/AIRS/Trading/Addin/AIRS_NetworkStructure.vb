' Describes a network's type and layer sizes, defaulting to one hidden layer of six units between
' six inputs and one output.
Namespace AIRS.Trading.Addin
Public Class AIRS_NetworkStructure

    Public Property NetworkType As EnumNetworkType = EnumNetworkType.Basic
    Public Property InputLayerSize As Int32 = 6
    Public Property HiddenLayerSize As Int32 = 6
    Public Property OutputLayerSize As Int32 = 1
    Public Property HiddenLayers As Int32 = 1

    Public Enum EnumNetworkType
        Basic
    End Enum
End Class
End Namespace
