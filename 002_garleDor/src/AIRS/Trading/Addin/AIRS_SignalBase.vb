Imports garleDor.Addin

Namespace AIRS.Trading.Addin
Public MustInherit Class AIRS_SignalBase
    Inherits SignalBase

    ''' <summary>
    ''' Overloads rather than overrides the base method, and returns an empty SignalOutput whatever
    ''' e holds.
    ''' </summary>
    Public Overloads Function GetData(ByVal e As AIRS_SignalInputBase) As SignalOutput
        Return New SignalOutput
    End Function
    ''' <summary>
    ''' Used for providing data to the network to train model database
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    Public Overridable Function GetTrainingData(ByVal e As AIRS_SignalInputBase) As AIRS_BrainData
        Return Nothing
    End Function
    ''' <summary>
    ''' Used for providing input to the network and see what it determines or does
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    Public Overridable Function GetCurrentStateData(ByVal e As AIRS_SignalInputBase) As AIRS_BrainData
        Return Nothing
    End Function
    Public Overridable Function GetNetworkStructure(ByVal e As AIRS_SignalInputBase) As AIRS_NetworkStructure
        Return Nothing
    End Function
End Class
End Namespace
