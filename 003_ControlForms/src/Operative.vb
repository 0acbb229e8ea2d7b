Public Class Operative
    Inherits System.Windows.Forms.Form
    Public Sub New(ByVal operativesTimeId As String)
    End Sub
End Class
