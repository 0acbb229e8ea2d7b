Public Class NewContract
    Inherits System.Windows.Forms.Form
    Public Sub New(ByVal contractId As String)
    End Sub
End Class
