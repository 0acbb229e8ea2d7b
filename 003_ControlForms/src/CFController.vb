''' <summary>
''' Carries the messages between the contracts panel, the main form and the open tabs: each method
''' raises its event to every form that listens.
''' </summary>
Public Class CFController

    Public Event OnDateChanged(ByVal dt As Date)
    Public Event OnUserSelected(ByVal user As String)
    Public Event OnContractClicked(ByVal Id As String)
    Public Event OnContractDeleted(ByVal Id As String)
    Public Event OnContractDataInput()
    Public Event OnOperativesInput()
    Public Event OnSaveData()

    Public Sub New()
    End Sub

    Public Sub DateChanged(ByVal dt As Date)
        RaiseEvent OnDateChanged(dt)
    End Sub

    Public Sub UserSelected(ByVal user As String)
        RaiseEvent OnUserSelected(user)
    End Sub

    Public Sub ContractClicked(ByVal Id As String)
        RaiseEvent OnContractClicked(Id)
    End Sub

    Public Sub ContractDeleted(ByVal Id As String)
        RaiseEvent OnContractDeleted(Id)
    End Sub

    Public Sub ContractDataInput()
        RaiseEvent OnContractDataInput()
    End Sub

    Public Sub OperativesInput()
        RaiseEvent OnOperativesInput()
    End Sub

    Public Sub SaveData()
        RaiseEvent OnSaveData()
    End Sub

End Class
