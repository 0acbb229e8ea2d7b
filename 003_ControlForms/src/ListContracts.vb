Public Class ListContracts
    Inherits System.Windows.Forms.Form
    Public Sub New(ByVal user As String, ByVal controller As CFController)
    End Sub
End Class
