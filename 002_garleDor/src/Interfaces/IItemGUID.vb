Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Namespace Interfaces
    Public Interface IItemGUID
        <Display(AutoGenerateField:=False), Bindable(False)>
        Property ItemGUID As String
    End Interface
End Namespace
