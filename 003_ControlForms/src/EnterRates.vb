Public Class EnterRates
    Inherits System.Windows.Forms.Form
    Public Sub New(ByVal title As String)
    End Sub
    Public ReadOnly Property PayRate As Decimal
    Public ReadOnly Property ChargeRate As Decimal
    Public ReadOnly Property BasicHours As Decimal
End Class
