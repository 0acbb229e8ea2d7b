Imports System.Reflection
Imports VacanciesSummary

''' <summary>008 VacanciesSummary: Form1 as RSHost.exe VacanciesSummary starts it, and the rules of Report and TaldalioReport.</summary>
Public Class VacanciesSummaryTests
    Implements IDisposable
    ''' <summary>
    ''' The form's opening period starts here at midnight: a vacancy dated one day earlier (C1
    ''' below) is left out.
    ''' </summary>
    Private Shared ReadOnly ThisMonth As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
    ''' <summary>
    ''' Last text raised through SoldeTec.Application.OnShowStatus, stored by OnStatus; the form
    ''' reports its 'N Vacancies selected' count this way.
    ''' </summary>
    Private status As String

    ''' <summary>
    ''' VacancyId is 'V' plus the job number and Company is 'Company ' plus it; Salary 30000,
    ''' Salary1 35000 and PaymentTerms 4500 come back from Report as SalaryRangeLow, SalaryRangeHigh
    ''' and FeeAmount, and status 0 shows as Open.
    ''' </summary>
    Private Shared Sub AddVacancy(jobNumber As String, user As String, regDate As Date, Optional status As Integer = 0, Optional engagementType As String = "Permanent")
        Exec("INSERT INTO Vacancies (JobNumber, VacancyId, UserName, Username2, Company, DisplayName, JobTitle, Discipline, EngagementType, VacancySource, Fee, RegDate, Status, Salary, Salary1, PaymentTerms, PermanentJob, FullPart) " &
             "VALUES (@p0, @p1, @p2, 'Second User', @p3, 'Client Contact', 'Site Manager', 'Construction', @p4, 'Website', '15%', @p5, @p6, 30000, 35000, 4500, 1, 1)",
             jobNumber, "V" & jobNumber, user, "Company " & jobNumber, engagementType, regDate, status)
    End Sub

    ''' <summary>
    ''' The contact gets Id 'C' plus the placement id and CandidateRef 77; the placement's VacancyId
    ''' column receives the job number, which is how these placements attach to their vacancy rows
    ''' below.
    ''' </summary>
    Private Shared Sub AddPlacement(id As String, jobNumber As String, candidate As String, datePlaced As Date, startDate As Date)
        Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, Discipline, ContactSource, Gender, IsEthnic, CandidateRef) VALUES (@p0, 2, @p1, 'Surveying', 'Referral', 'F', 1, 77)", "C" & id, candidate)
        Exec("INSERT INTO Placements (PlacementId, VacancyId, ContactId, DisplayName, Fee, DatePlaced, StartDate, BillableSalary, InvoiceTotal) VALUES (@p0, @p1, @p2, @p3, 5000, @p4, @p5, 32000, 7680)",
             id, jobNumber, "C" & id, candidate, datePlaced, startDate)
    End Sub

    ''' <summary>
    ''' Start runs first with fresh settings because the form reads the host when it loads; the
    ''' caller disposes the returned form.
    ''' </summary>
    Private Function OpenForm(Optional isManager As Boolean = True) As Form1
        Start(NewSettings(isManager:=isManager))
        Dim form As New Form1
        Assert.Empty(CloseDialogs(Sub() form.Show()))
        Return form
    End Function

    ''' <summary>
    ''' xUnit builds one instance per test, so each test attaches its own handler here and detaches
    ''' it in Dispose; left attached on the shared event, it would keep writing into a finished
    ''' test's field.
    ''' </summary>
    Public Sub New()
        AddHandler SoldeTec.Application.OnShowStatus, AddressOf OnStatus
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler SoldeTec.Application.OnShowStatus, AddressOf OnStatus
    End Sub

    Private Sub OnStatus(source As Object, e As SoldeTec.StringArgs)
        status = e.Data
    End Sub

    ''' <summary>
    ''' Values in display order; a null cell would throw, so only columns filled on every row suit
    ''' it.
    ''' </summary>
    Private Shared Function Cells(form As Form1, column As String) As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(column).Value.ToString).ToArray()
    End Function

    ''' <summary>
    ''' Single throws unless the report produced exactly one row for the job number.
    ''' </summary>
    Private Shared Function Row(table As DataTable, jobNumber As String) As DataRow
        Return table.Select("JobNumber = '" & jobNumber & "'").Single()
    End Function

    <Fact>
    Public Sub Opening_ListsThisMonthsOpenVacanciesOneRowAPlacementByConsultant()
        ResetDatabase()
        ' Only A1 and B1 qualify: C1 predates this month and D1 has status 1; B1's two placements
        ' give it two rows, so three rows sorted by consultant.
        AddVacancy("A1", "Sarah Mitchell", ThisMonth.AddHours(9))
        AddVacancy("B1", "James Carter", ThisMonth.AddHours(9))
        AddPlacement("P1", "B1", "Emma Wilson", ThisMonth.AddDays(3), ThisMonth.AddDays(33))
        AddPlacement("P2", "B1", "Ryan Patel", ThisMonth.AddDays(1), ThisMonth.AddDays(8))
        AddVacancy("C1", "Admin", ThisMonth.AddDays(-1))
        AddVacancy("D1", "Admin", ThisMonth.AddHours(9), status:=1)
        Using form = OpenForm()
            Assert.Equal({"James Carter", "James Carter", "Sarah Mitchell"}, Cells(form, "Consultant"))
            Assert.Equal("3 Vacancies selected", status)
            Dim placed = form.DataGridView1.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("Candidate").Value.ToString = "Emma Wilson")
            ' For Emma Wilson, NoticePeriod 30 is day 33 minus day 3, TimeToHire 2 is 09:00 on day
            ' 0 to midnight on day 3 (2 days 15 hours) cut to whole days, and Salary and
            ' InvoiceTotal are the placement's 32000 and 7680.
            Assert.Equal(New Object() {30, 2, 32000D, 7680D}, New Object() {placed.Cells("NoticePeriod").Value, placed.Cells("TimeToHire").Value, placed.Cells("Salary").Value, placed.Cells("InvoiceTotal").Value})
            Assert.Equal(ThisMonth.AddDays(3), placed.Cells("DatePlaced").Value)
        End Using
    End Sub

    <Fact>
    Public Sub ShowResults_ListsThePeriod_ConsultantAndStatusFilter()
        ResetDatabase()
        ' U3 is suspended, so the consultant list holds only U1 and U2.
        Exec("INSERT INTO Users (UserId, Username, Suspended) VALUES ('U1', 'Sarah Mitchell', 0), ('U2', 'James Carter', 0), ('U3', 'Priya Shah', 1)")
        AddVacancy("A1", "Sarah Mitchell", #3/1/2025 9:00:00 AM#)
        AddVacancy("A2", "Sarah Mitchell", #3/31/2025 9:00:00 PM#, status:=1)
        AddVacancy("B1", "James Carter", #3/15/2025#)
        AddVacancy("B2", "James Carter", #4/1/2025#)
        Using form = OpenForm()
            Assert.Equal({"James Carter", "Sarah Mitchell"}, form.RepositoryItemComboBox1.Items.Cast(Of String))
            ' Setting the dates alone leaves the grid empty; the listing reloads when
            ' BarButtonItem1 is clicked.
            form.BarEditItem2.EditValue = #3/1/2025#
            form.BarEditItem3.EditValue = #3/31/2025#
            Assert.Empty(Cells(form, "JobNumber"))
            form.BarButtonItem1.PerformClick()
            Assert.Equal({"A1", "B1"}, Cells(form, "JobNumber").OrderBy(Function(j) j))
            Assert.Equal("2 Vacancies selected", status)
            ' A partial name is enough to narrow the rows to one consultant.
            form.BarEditItem1.EditValue = "Sarah"
            Assert.Equal({"A1"}, Cells(form, "JobNumber"))
            Assert.False(form.BarCheckItem1.Checked)
            ' Checking BarCheckItem3 leaves BarCheckItem2 unchecked and shows only status-1 A2; A2
            ' at 21:00 on 31 March proves the end date covers its whole day, while B2 on 1 April
            ' stays out.
            form.BarCheckItem3.Checked = True
            Assert.False(form.BarCheckItem2.Checked)
            Assert.Equal({"A2"}, Cells(form, "JobNumber"))
            form.BarCheckItem3.Checked = False
            Assert.Equal({"A1", "A2"}, Cells(form, "JobNumber").OrderBy(Function(j) j))
            ' BarCheckItem1 clears the consultant text and lists every consultant again.
            form.BarCheckItem1.Checked = True
            Assert.True(form.BarCheckItem1.Checked)
            Assert.Equal("", form.BarEditItem1.EditValue)
            Assert.Equal({"A1", "A2", "B1"}, Cells(form, "JobNumber").OrderBy(Function(j) j))
        End Using
    End Sub

    <Fact>
    Public Sub SettingId197_RunsTaldalioReport_PlacementBoxesReloadAtOnce()
        ResetDatabase()
        ' A Settings row with Id 197 and empty Username makes the form use TaldalioReport, which
        ' adds the Consultant2 column and swaps RibbonPageGroup4 for RibbonPageGroup6.
        Exec("INSERT INTO Settings (SettingsId, Id, Username) VALUES ('S1', 197, '')")
        AddVacancy("A1", "Sarah Mitchell", ThisMonth.AddHours(9))
        AddPlacement("P1", "A1", "Emma Wilson", ThisMonth.AddDays(2), ThisMonth.AddDays(30))
        AddVacancy("B1", "James Carter", ThisMonth.AddHours(10))
        Using form = OpenForm()
            Assert.True(form.DataGridView1.Columns.Contains("Consultant2"))
            Assert.False(form.RibbonPageGroup4.Visible)
            Assert.True(form.RibbonPageGroup6.Visible)
            ' Only placed vacancies show at first; checking BarCheckItem5 adds B1 ahead of A1 and
            ' clearing BarCheckItem4 drops A1, each change reloading without BarButtonItem1.
            Assert.Equal({"A1"}, Cells(form, "JobNumber"))
            Assert.Equal(32000D, CDec(form.DataGridView1.Rows(0).Cells("Salary").Value))
            form.BarCheckItem5.Checked = True
            Assert.Equal({"B1", "A1"}, Cells(form, "JobNumber"))
            form.BarCheckItem4.Checked = False
            Assert.Equal({"B1"}, Cells(form, "JobNumber"))
            Assert.Equal("1 Vacancies selected", status)
        End Using
    End Sub

    <Fact>
    Public Sub Copy_PutsTheGridOnTheClipboardForAManagerOnly()
        ResetDatabase()
        AddVacancy("A1", "Sarah Mitchell", ThisMonth.AddHours(9))
        Using form = OpenForm(isManager:=False)
            ' For a non-manager the click raises no dialog and nothing from the grid reaches the
            ' cleared clipboard.
            Clipboard.Clear()
            Assert.Empty(CloseDialogs(Sub() form.BarButtonItem2.PerformClick()))
            Assert.DoesNotContain("Sarah Mitchell", Clipboard.GetText())
        End Using
        Using form = OpenForm()
            ' A manager's copy of all selected cells includes the headers and raises one
            ' confirmation.
            form.DataGridView1.SelectAll()
            Assert.Equal({"Copied to Clipboard - please paste into Excel"}, CloseDialogs(Sub() form.BarButtonItem2.PerformClick()))
            Assert.Contains("Consultant", Clipboard.GetText())
            Assert.Contains("Sarah Mitchell", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClick_OpensThatVacancyInTheHost_DefinitionsOpensAndCloses()
        ResetDatabase()
        AddVacancy("A1", "Sarah Mitchell", ThisMonth.AddHours(9))
        AddVacancy("B1", "James Carter", ThisMonth.AddHours(9))
        Using form = OpenForm()
            ' Rows sort by consultant, so row 1 is Sarah Mitchell's A1; OnDoubleClick is
            ' protected, hence the reflection, and the host's VacancyWindow for that vacancy is
            ' disposed by Using.
            form.DataGridView1.Rows(1).Selected = True
            form.DataGridView1.Rows(0).Selected = False
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.DataGridView1, {EventArgs.Empty})
            Using window = Application.OpenForms.OfType(Of RSHost.VacancyWindow).Single()
                Assert.Equal("Vacancy A1 - Company A1", window.Text)
                Assert.Contains(window.Fields.Items.Cast(Of ListViewItem), Function(i) i.Text = "UserName" AndAlso i.SubItems(1).Text = "Sarah Mitchell")
            End Using
            Assert.Equal({"Definitions"}, CloseDialogs(Sub() form.BarButtonItem3.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub Report_CountsCVsInterviewsAndOffersFromTheStartDate_PlacementDays()
        ResetDatabase()
        AddVacancy("A1", "Sarah Mitchell", #3/3/2025 9:00:00 AM#)
        ' L1 and L2, sent on 5 and 9 March, give CVsSent 2 and FirstToLastCVSent 4; L3 has CVSent
        ' 0 and L4 is registered before StartReport. Offers counts L1 and L2, OffersRejected only
        ' L1, since L2's flag is null.
        For Each cv In {({"L1", "2025-03-05 10:00", "1", "1", "1"}), ({"L2", "2025-03-09 10:00", "1", "1", Nothing}), ({"L3", "2025-03-06", "0", "0", "0"}), ({"L4", "2025-02-20", "1", "1", "0"})}
            Exec("INSERT INTO CandidatesList2 (CandidatesListId, JobNumber, DateCVSent, CVSent, Offered, RejectedOffer, RegDate) VALUES (@p0, 'A1', @p1, @p2, @p3, @p4, @p1)", cv(0), cv(1), cv(2), cv(3), cv(4))
        Next
        ' First interviews I1, I3, I2 (8, 10, 13 March) give 3 and a spread of 5 days; I4 and I5
        ' (15 and 18 March) give 2 and a spread of 3; I6 brings the total to 6; 09:00 on 3 March
        ' to 10:00 on 8 March gives DaysTillInterview 5.
        For Each interview In {({"I1", "1", "2025-03-08 10:00"}), ({"I2", "1", "2025-03-13 10:00"}), ({"I3", "1", "2025-03-10"}), ({"I4", "2", "2025-03-15"}), ({"I5", "2", "2025-03-18"}), ({"I6", "3", "2025-03-20"})}
            Exec("INSERT INTO Interviews (InterviewId, VacancyId, InterviewNo, InterviewDate, RegDate) VALUES (@p0, 'A1', @p1, @p2, '2025-03-01')", interview(0), interview(1), interview(2))
        Next
        ' I7 is held on 4 March but registered on 28 February, before StartReport, so no interview
        ' count includes it: the filter is on RegDate.
        Exec("INSERT INTO Interviews (InterviewId, VacancyId, InterviewNo, InterviewDate, RegDate) VALUES ('I7', 'A1', 1, '2025-03-04', '2025-02-28')")
        AddVacancy("B1", "James Carter", #3/10/2025 9:00:00 AM#)
        ' Registered at 09:00 on 10 March and placed at 08:00 on 20 March is 9 days 23 hours, so
        ' TimeToHire 9; from then to the 14 April start gives NoticePeriod 24.
        AddPlacement("P1", "B1", "Emma Wilson", #3/20/2025 8:00:00 AM#, #4/14/2025#)
        Exec("INSERT INTO Segments (SegmentId, Segment) VALUES ('G1', 'Residential'), ('G2', 'Commercial')")
        ' G1 tags vacancy B1, giving JobSubsector, and G2 tags CP1, the contact created for P1,
        ' giving SubSector.
        Exec("INSERT INTO SgmtInstances (SegmentId, ObjectId) VALUES ('G1', 'B1'), ('G2', 'CP1')")
        Start(NewSettings())
        Dim report As New Report With {.StartReport = #3/1/2025#, .EndReport = #3/31/2025#}
        Assert.Empty(CloseDialogs(Sub() report.GetVacancyData()))
        Dim a = Row(report.ResultsListing, "A1")
        Assert.Equal(New Object() {2, 4, 3, 2, 6, 5, 5, 3, 2, 1},
                     New Object() {a("CVsSent"), a("FirstToLastCVSent"), a("FirstInterviews"), a("SecondInterviews"), a("TotalInterviews"), a("DaysTillInterview"), a("DaysFirstSpread"), a("DaysSecondSpread"), a("Offers"), a("OffersRejected")})
        Assert.Equal(New Object() {"Open", "True", "", ""}, New Object() {a("Status"), a("JobType"), a("Candidate").ToString, a("JobSubsector")})
        Dim b = Row(report.ResultsListing, "B1")
        Assert.Equal(New Object() {24, 9, 77}, New Object() {b("NoticePeriod"), b("TimeToHire"), b("CandidateRef")})
        Assert.Equal(New Object() {"Emma Wilson", "Referral", "Surveying", "Commercial", "Residential"}, New Object() {b("Candidate"), b("Source"), b("Discipline"), b("SubSector"), b("JobSubsector")})
        Assert.Equal(New Object() {30000D, 35000D, 4500D}, New Object() {b("SalaryRangeLow"), b("SalaryRangeHigh"), b("FeeAmount")})
    End Sub

    <Fact>
    Public Sub Report_MonthRunsFromTheFirstToTheEndOfTheLastDay()
        ResetDatabase()
        ' JAN at 23:59 on 31 January and MAR at midnight on 1 March fall outside February 2028,
        ' while FEB29 at 23:00 falls inside.
        AddVacancy("JAN", "Admin", #1/31/2028 11:59:00 PM#)
        AddVacancy("FEB1", "Admin", #2/1/2028#)
        AddVacancy("FEB29", "Admin", #2/29/2028 11:00:00 PM#)
        AddVacancy("MAR", "Admin", #3/1/2028#)
        Start(NewSettings())
        ' SetDates takes the month around ReportDate: 10 February 2028 gives 1 to 29 February, and
        ' ReportEnd shows the end as day, short month and year.
        Dim report As New Report With {.ReportDate = #2/10/2028#}
        report.SetDates()
        Assert.Equal({#2/1/2028#, #2/29/2028#}, {report.StartReport, report.EndReport})
        Assert.Equal("29 Feb 2028", report.ReportEnd)
        report.GetVacancyData()
        Assert.Equal({"FEB1", "FEB29"}, report.ResultsListing.Rows.Cast(Of DataRow).Select(Function(r) r("JobNumber").ToString).OrderBy(Function(j) j))
    End Sub

    <Fact>
    Public Sub TaldalioReport_CandidateDetails_RoundedTimeToHire_PlacementChoice()
        ResetDatabase()
        ' A null EngagementType is reported as 'Not Specified'.
        AddVacancy("A1", "Sarah Mitchell", #3/1/2025#, engagementType:=Nothing)
        AddPlacement("P1", "A1", "Emma Wilson", #3/3/2025 6:00:00 PM#, #4/1/2025#)
        AddVacancy("B1", "James Carter", #3/2/2025#)
        Start(NewSettings())
        ' Built with True and False, the report lists only A1, the vacancy with a placement.
        Dim report As New TaldalioReport(True, False) With {.StartReport = #3/1/2025#, .EndReport = #3/31/2025#}
        report.GetVacancyData()
        Dim a = report.ResultsListing.Rows.Cast(Of DataRow).Single()
        Assert.Equal(New Object() {"A1", "Second User", "F", "Not Specified", "Website", "Construction"}, New Object() {a("JobNumber"), a("Consultant2"), a("Gender"), a("EngagementType"), a("Source"), a("Discipline")})
        ' TaldalioReport rounds TimeToHire: midnight on 1 March to 18:00 on 3 March is 2.75 days,
        ' giving 3, where Report cut B1's 9 days 23 hours to 9.
        Assert.Equal(New Object() {3, True, True}, New Object() {a("TimeToHire"), a("IsEthnic"), a("IsNewClient")})
        ' Each GetVacancyData rebuilds ResultsListing from the flags: neither set gives no rows,
        ' and withoutPlacements alone gives the unplaced B1.
        report.withPlacements = False
        report.GetVacancyData()
        Assert.Equal(0, report.ResultsListing.Rows.Count)
        report.withoutPlacements = True
        report.GetVacancyData()
        Assert.Equal({"B1"}, report.ResultsListing.Rows.Cast(Of DataRow).Select(Function(r) r("JobNumber").ToString))
    End Sub
End Class
