''' <summary>
''' The details of a contract (a Contracts2 row of the shared dataset), edited in place. A contract
''' that goes on has no End Date: untick it to clear.
''' </summary>
Public Class NewContract
    Inherits RowEditor

    Public Sub New(ByVal contractId As String)
        MyBase.New("Contracts2", contractId, New String() {"CompanyName", "Description", "DisplayName", "Username",
            "Status", "PurchaseRef", "ReportTo", "InvoicesTo", "Location", "SiteName", "SiteReference", "ClientAccount",
            "Sector", "PayPlan", "StandardHours", "StartDate", "EndDate", "CurrentWeekEnd", "Notes"})
        Text = "Contract - " & Row("CompanyName").ToString
    End Sub

End Class
