''' <summary>
''' A plain modal view of one contract (assignment): its fields, read-only, opened by a double-click
''' on a contract row of the dashboard.
''' </summary>
Public Class Contract3
    Inherits Form

    ''' <summary>
    ''' Each field of the assignment becomes one "Caption: value" line. The operative's name is also
    ''' used in the title.
    ''' </summary>
    Public Sub New(details As Assignment)
        Text = "Contract " & details.Operative
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 330)
        MinimizeBox = False
        MaximizeBox = False
        ' A read-only multiline TextBox lets the lines be selected and copied. It scrolls when the
        ' text is taller than the 330-pixel form.
        Dim fields As New TextBox With {.Name = "Details", .TabStop = False, .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical}
        ' Dates show as "dd MMM yyyy" and money always with two places. Hours per payment drop
        ' trailing zeros, so 37.5 shows "37.5" and 40 shows "40".
        fields.Lines = {
            "Operative: " & details.Operative,
            "Company: " & details.Company,
            "Job Title: " & details.JobTitle,
            "Location: " & details.Location,
            "Team: " & details.Team,
            "Hiring Manager: " & details.HiringManager,
            "Agency: " & details.Agency,
            "Umbrella Company: " & details.UmbrellaCompany,
            "Start Date: " & details.StartDate.ToString("dd MMM yyyy"),
            "End Date: " & details.EndDate.ToString("dd MMM yyyy"),
            "Charge Rate: " & details.ChargeRate.ToString("0.00"),
            "Pay Rate: " & details.PayRate.ToString("0.00"),
            "Mileage Rate: " & details.MileageRate.ToString("0.00"),
            "Hours Per Payment: " & details.HoursPerPayment.ToString("0.##"),
            "Pay Plan: " & details.PayPlan.ToString,
            "Notes: " & details.Notes}
        ' Close is also the CancelButton, so Esc and the button both end the modal view with
        ' Cancel.
        Dim closeButton As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
        ' The filled box is added before the bottom-docked button, so it takes only the space the
        ' button leaves.
        Controls.Add(fields)
        Controls.Add(closeButton)
        CancelButton = closeButton
    End Sub
End Class
