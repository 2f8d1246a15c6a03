' Holds a network status, Offline by default, with checks for the Ready and Training states.
Namespace AIRS.Trading.Addin
Public Class AIRS_BrainStatus

    Public Property Status As EnumStatus = EnumStatus.Offline

    Public Sub New()

    End Sub
    Public Sub New(ByVal stat As EnumStatus)
        Status = stat
    End Sub
    ''' <summary>
    ''' An integer maps by position in EnumStatus, so 0 gives Offline and 4 gives Ready.
    ''' </summary>
    Public Sub New(ByVal stat As Int32)
        Status = stat
    End Sub
    Public Function IsReady() As Boolean
        Return Me.Status = EnumStatus.Ready
    End Function

    Public Function IsTraining() As Boolean
        Return Me.Status = EnumStatus.Training
    End Function
    Public Enum EnumStatus
        Offline
        Does_Not_Exist
        Training
        Ready_Not_Trained
        Ready
        Data_Not_Ready
    End Enum

End Class
End Namespace
