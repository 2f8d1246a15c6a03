' Broker pre-logon step: GetPreLogonUI supplies a WPF Control, ControlAdded receives a control,
' and CanProceed answers yes or no.
Imports System.Windows.Controls

Namespace Interfaces
Public Interface IBrokerHaveSpecialPreLogonInfoToGather

    Function GetPreLogonUI() As Control
    Sub ControlAdded(ByVal c As Control)

    Function CanProceed() As Boolean
End Interface

End Namespace
