Imports System.Runtime.InteropServices
Namespace Abstracts

    ''' <summary>
    ''' Data passing on the Request of the Account Balance
    ''' </summary>
    <Serializable(), System.Runtime.InteropServices.ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual), System.ComponentModel.Bindable(False)>
    Public NotInheritable Class AccountBalanceRequest
        Inherits AccountBase

        ''' <summary>
        ''' COM clients need a public parameterless constructor to create this class; no account is
        ''' passed.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Sub New(a As Account)
            MyBase.New(a)
        End Sub

    End Class
End Namespace
