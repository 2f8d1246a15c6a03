Imports garleDor.Abstracts
Imports garleDor.Enums
Imports garleDor.Attributes

Namespace Arguments
    ''' <summary>
    ''' Key and StrategyID together name an analysis. No Equals override is defined, so equal values
    ''' still compare as different objects.
    ''' </summary>
    <Serializable()> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class ContinuousAnalysisKey
        Public Key As String 'Identifier used for a single trading element. paymarket, symbol etc
        Public StrategyID As String 'Provider Identifier or other means you want to distingush
        ''' <summary>
        ''' Both values are stored as given; Nothing is accepted.
        ''' </summary>
        Public Sub New(ByVal iKey As String, ByVal iStrategyID As String)
            Me.Key = iKey
            Me.StrategyID = iStrategyID
        End Sub
    End Class
End Namespace
