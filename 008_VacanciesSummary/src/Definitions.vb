''' <summary>
''' The modal dialog the Definitions button opens: what each column of the report holds, as Report
''' and TaldalioReport work it out.
''' </summary>
Public Class Definitions
    Inherits Form

    ''' <summary>
    ''' Joined with NewLine into a single text, each empty string gives a blank line between groups.
    ''' The text defines derived columns by days, for example NoticePeriod: placed 1 Mar and
    ''' starting 15 Mar gives 14, while a missing start date shows as 1 Jan 2000.
    ''' </summary>
    Private Shared ReadOnly Lines() As String = {
        "The report lists the vacancies registered from the Start Date to the End Date (whole days), one row for each placement of a placed vacancy and one row for each vacancy without placements, sorted by consultant.",
        "",
        "Consultant - the vacancy's consultant. Company, Client, Position, Location - the vacancy's company, client contact, job title and location.",
        "Status - Open when the vacancy is open, otherwise Closed. JobType - True for a permanent job. JobStatus - the vacancy's job status.",
        "JobSubsector - the first sub-sector attached to the vacancy. VacDiscipline - the vacancy's discipline.",
        "Job Date - the date the vacancy was registered. VacancyId - the vacancy's reference.",
        "SalaryRangeLow, SalaryRangeHigh - the vacancy's salary range. Fee(%) - the fee as written on the vacancy. FeeAmount - the vacancy's payment terms.",
        "",
        "Counts of activity dated from the Start Date on (activity after the End Date is counted too):",
        "CVs Sent - CVs sent for the vacancy. FirstToLastCVSent - days from the first to the last of them (0 with fewer than two).",
        "FirstInterviews, SecondInterviews - interviews numbered 1 and 2. TotalInterviews - all interviews, whatever their number.",
        "DaysTillInterview - days from the Job Date to the earliest first interview.",
        "DaysFirstSpread, DaysSecondSpread - days from the earliest to the latest first (second) interview, when there is more than one.",
        "Offers - candidates offered the job. OffersRejected - those of them who rejected the offer.",
        "",
        "Placed vacancies:",
        "Candidate, Source, CandidateRef - the placed candidate, the candidate's source and reference. SubSector, Discipline - the candidate's first sub-sector and discipline.",
        "DatePlaced, StartDate - the dates of the placement and of the start (1 Jan 2000 when not given).",
        "NoticePeriod - whole days from DatePlaced to StartDate. TimeToHire - whole days from the Job Date to DatePlaced.",
        "Salary - the placement's billable salary. InvoiceTotal - the placement's invoice total.",
        "",
        "With the placement filters (Has Placements, No Placements) the report has no CV, interview or offer counts, and:",
        "Consultant2 - the vacancy's second consultant. IsNewClient - the vacancy's full/part flag. EngagementType - the vacancy's engagement type (Not Specified when none).",
        "Source, Discipline - the vacancy's source and discipline. Gender, IsEthnic - the placed candidate's.",
        "TimeToHire - days from the Job Date to DatePlaced, rounded to the nearest day."}

    Public Sub New()
        Text = "Definitions"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' The dialog is opened as a child of the report, so it gets no taskbar button of its own.
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(640, 460)

        ' Close carries DialogResult.OK and is both AcceptButton and CancelButton, so Enter, Esc
        ' and a click all close it the same way.
        Dim closeButton As New Button With {.Text = "Close", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        ' A read-only TextBox turns to the control colour by default. Setting BackColor to Window
        ' keeps the text on a normal page background.
        Dim textBox As New TextBox With {.Multiline = True, .ReadOnly = True, .TabStop = False, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill,
            .BackColor = SystemColors.Window, .Text = String.Join(Environment.NewLine, Lines)}
        ' The filled text box is added first, so the bottom-docked button keeps its strip and the
        ' text fills the rest.
        Controls.Add(textBox)
        Controls.Add(closeButton)
        AcceptButton = closeButton
        CancelButton = closeButton
    End Sub
End Class
