Imports System.Reflection
Imports TalreTo

''' <summary>
''' 006 TalreTo, the consultant's dashboard: Form1 as the host starts it (Admin logged in) and
''' GPEstimate, on rows each test writes. Weeks run Monday to Sunday from this week's Monday.
''' </summary>
Public Class TalreToTests
    Implements IDisposable

    ''' <summary>
    ''' Monday of the current week. For example, a Wednesday (3) gives (3 + 6) Mod 7 = 2 days back.
    ''' </summary>
    Private ReadOnly monday As Date = Date.Today.AddDays(-((CInt(Date.Today.DayOfWeek) + 6) Mod 7))
    ''' <summary>
    ''' The end date given to open-ended contracts here. The contract details show it as 01 Jan
    ''' 2000.
    ''' </summary>
    Private ReadOnly nullDate As New Date(2000, 1, 1)
    Private ReadOnly statuses As New List(Of String)
    ''' <summary>
    ''' Collects every status text the application reports during the test. It is kept in a field so
    ''' Dispose can remove this same delegate.
    ''' </summary>
    Private ReadOnly statusHandler As SoldeTec.Application.StringEventHandler = Sub(source, e) statuses.Add(e.Data)
    ''' <summary>
    ''' Every form opened through Open is recorded here and disposed with the test instance.
    ''' </summary>
    Private ReadOnly forms As New List(Of Form)

    ''' <summary>
    ''' A new instance runs for each test, so every test starts from a reset database holding these
    ''' four users.
    ''' </summary>
    Public Sub New()
        TestHost.ResetDatabase()
        For Each user In {"Admin", "James Carter", "Sarah Mitchell", "Priya Shah"}
            ' ShortUser is the first two letters of the name, and Suspended is True only for the
            ' last user in the list.
            TestHost.Exec("INSERT INTO Users (UserId, Username, ShortUser, Suspended) VALUES (@p0, @p0, @p1, @p2)", user, user.Substring(0, 2), user = "Priya Shah")
        Next
        AddHandler SoldeTec.Application.OnShowStatus, statusHandler
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The status event is shared, so unless the handler is removed, this instance would keep
        ' collecting later tests' statuses.
        RemoveHandler SoldeTec.Application.OnShowStatus, statusHandler
        forms.ForEach(Sub(f) f.Dispose())
    End Sub

    ''' <summary>Starts the host as Admin and shows the dashboard as the host does (Load, then Shown).</summary>
    Private Function Open(Optional isManager As Boolean = True, Optional viewsDate As Date? = Nothing, Optional form As Form1 = Nothing) As Form1
        TestHost.Start(TestHost.NewSettings("Admin", isManager))
        form = If(form, New Form1)
        forms.Add(form)
        ' Setting the private viewsDate before Show makes the quarter and last-month views start
        ' from that day instead of today. The field is found by name, so renaming it breaks these
        ' tests.
        If viewsDate.HasValue Then GetType(Form1).GetField("viewsDate", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, viewsDate.Value)
        Assert.Empty(TestHost.CloseDialogs(Sub()
                                               form.Show()
                                               Application.DoEvents()
                                           End Sub))
        Return form
    End Function

    ''' <summary>A control or tile the designer declares (Friend, so reached by name).</summary>
    Private Shared Function Item(Of T)(form As Form1, name As String) As T
        ' Visual Basic exposes designer controls declared WithEvents as properties, hence
        ' GetProperty here, while Field reads plain private fields.
        Return CType(GetType(Form1).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    Private Shared Function Field(Of T)(form As Form1, name As String) As T
        Return CType(GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ''' <summary>Raises a control's Click or DoubleClick as a mouse click does.</summary>
    Private Shared Sub Raise(control As Control, Optional method As String = "OnClick")
        ' OnClick and OnDoubleClick are protected members of Control, reached by reflection. They
        ' raise the events without any real mouse input.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Sub ClickTile(form As Form1, tile As String)
        ' The tile click must raise no dialog.
        Assert.Empty(TestHost.CloseDialogs(Sub() Item(Of DevExpress.XtraBars.Navigation.TileBarItem)(form, tile).PerformItemClick()))
    End Sub

    ''' <summary>Open-ended, finishing, my candidates, interviews, notes.</summary>
    Private Shared Function Counts(form As Form1) As String
        ' The five labels are read in the order the summary gives, joined by spaces.
        Return String.Join(" ", {"Label3", "Label23", "Label6", "Label9", "Label7"}.Select(Function(name) Item(Of Label)(form, name).Text))
    End Function

    Private Shared Function GridColumn(form As Form1, column As String) As String()
        Return Item(Of DataGridView)(form, "DataGridView1").Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(column).Value.ToString).ToArray
    End Function

    ''' <summary>
    ''' By default a contract has plan 0 and zero hours and rates, so it adds nothing to gross
    ''' profit unless values are given.
    ''' </summary>
    Private Shared Sub AddContract(id As String, user As String, startDate As Date, endDate As Date, Optional payPlan As Object = 0, Optional hours As Decimal = 0, Optional charge As Decimal = 0, Optional pay As Decimal = 0)
        TestHost.Exec("INSERT INTO Contracts2 (ContractId, Username, OperativeId, CompanyName, Description, CandidateProvider, DisplayName, Notes, PayPlan, StandardHours, ChargeRate, PayRate, StartDate, EndDate) " &
            "VALUES (@p0, @p1, 'OP1', @p2, 'Electrician', 'Direct', 'Alison Grant', 'Nights', @p3, @p4, @p5, @p6, @p7, @p8)", id, user, "Co " & id, payPlan, hours, charge, pay, startDate, endDate)
    End Sub

    Private Shared Sub AddInterview(id As String, user As String, interviewDate As Date)
        TestHost.Exec("INSERT INTO Interviews (InterviewId, Username, Company, Job, CandidateName, InterviewDate, IsFinalInterview) VALUES (@p0, @p1, 'Hartwell', 'Engineer', 'Liam', @p2, 0)", id, user, interviewDate)
    End Sub

    <Fact>
    Public Sub OpensOnThisWeekWithTheLoginUsersCounts()
        ' OP1 and OP2 (Descriptor 2, Admin's) make the candidate count 2. CL1 has Descriptor 1,
        ' and OP3 belongs to another user.
        For Each c In {({"OP1", "2", "Admin"}), ({"OP2", "2", "Admin"}), ({"CL1", "1", "Admin"}), ({"OP3", "2", "Sarah Mitchell"})}
            TestHost.Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, Username) VALUES (@p0, @p1, @p0, @p2)", c(0), c(1), c(2))
        Next
        ' OPEN1 and OPEN2 are open-ended and the only contracts counted as open-ended, making 2.
        ' LATER starts next Monday, and OTHER belongs to another user.
        AddContract("OPEN1", "Admin", monday.AddDays(-30), nullDate)
        AddContract("OPEN2", "Admin", monday.AddDays(6), nullDate)      ' starts on the Sunday
        AddContract("LATER", "Admin", monday.AddDays(7), nullDate)
        AddContract("OTHER", "Sarah Mitchell", monday.AddDays(-30), nullDate)
        ' ENDS1 (ends Monday) and ENDS2 (ends Sunday) are counted as finishing, making 2. ENDED
        ' ends last Sunday and ENDSLATER next Monday, so neither counts.
        AddContract("ENDS1", "Admin", monday.AddDays(-30), monday)
        AddContract("ENDS2", "Admin", monday.AddDays(-30), monday.AddDays(6))
        AddContract("ENDED", "Admin", monday.AddDays(-30), monday.AddDays(-1))
        AddContract("ENDSLATER", "Admin", monday.AddDays(-30), monday.AddDays(7))
        ' IV1 at Monday 00:00 and IV2 at Sunday 23:59:59 fall in the week. IV3 is one second too
        ' early and IV4 is next Monday at midnight, so the interview count is 2.
        AddInterview("IV1", "Admin", monday)
        AddInterview("IV2", "Admin", monday.AddDays(7).AddSeconds(-1))  ' Sunday 23:59:59
        AddInterview("IV3", "Admin", monday.AddSeconds(-1))
        AddInterview("IV4", "Admin", monday.AddDays(7))
        AddInterview("IV5", "Sarah Mitchell", monday)
        ' Only J1 is counted as a note, making 1. J2 has event 17, J3 belongs to another user, and
        ' J4 falls on last Sunday.
        For Each j In {({"J1", "58", "Admin", "6"}), ({"J2", "17", "Admin", "2"}), ({"J3", "58", "Sarah Mitchell", "2"}), ({"J4", "58", "Admin", "-1"})}
            TestHost.Exec("INSERT INTO Journal (EventId, Event, Username, EventDate) VALUES (@p0, @p1, @p2, @p3)", j(0), j(1), j(2), monday.AddDays(CInt(j(3))).AddHours(12))
        Next

        Dim form = Open()

        Assert.Equal("2 2 2 2 1", Counts(form))
        Assert.Equal("Admin", Item(Of Label)(form, "Label2").Text)
        Assert.Equal("This Week", Item(Of Label)(form, "Label21").Text)
        ' The status must end with a two-digit hour and minute.
        Assert.Matches("^MyDashboard refreshed \d\d:\d\d$", statuses.Last)
    End Sub

    ''' <summary>The views oldest first, in each part of the year: four quarters, then Last Month,
    ''' Last Week and This Week; Earlier and Later stop at either end.</summary>
    <Theory>
    <InlineData("2026-01-20", "Q1-2025 Q2-2025 Q3-2025 Q4-2025", "2025-12-01", "2025-12-31")>
    <InlineData("2024-03-15", "Q2-2023 Q3-2023 Q4-2023 Q1-2024", "2024-02-01", "2024-02-29")>
    <InlineData("2026-06-30", "Q3-2025 Q4-2025 Q1-2026 Q2-2026", "2026-05-01", "2026-05-31")>
    <InlineData("2026-08-01", "Q4-2025 Q1-2026 Q2-2026 Q3-2026", "2026-07-01", "2026-07-31")>
    Public Sub EarlierAndLaterStepThroughTheSevenViews(viewsDate As String, quarters As String, lastMonthStart As String, lastMonthEnd As String)
        Dim expected As New List(Of String)
        For Each q In quarters.Split(" "c)
            ' "Qn-yyyy" gives the year from index 3 and the quarter digit at index 1. The first
            ' month is n × 3 − 2; for example, Q3 gives July.
            Dim first As New Date(CInt(q.Substring(3)), CInt(q.Substring(1, 1)) * 3 - 2, 1)
            ' The quarter's last day is the first day three months later, minus one day.
            expected.Add(q & " " & first.ToString("yyyy-MM-dd") & " " & first.AddMonths(3).AddDays(-1).ToString("yyyy-MM-dd"))
        Next
        expected.Add("Last Month " & lastMonthStart & " " & lastMonthEnd)
        ' Last Week and This Week come from today's Monday, not from viewsDate.
        expected.Add("Last Week " & monday.AddDays(-7).ToString("yyyy-MM-dd") & " " & monday.AddDays(-1).ToString("yyyy-MM-dd"))
        expected.Add("This Week " & monday.ToString("yyyy-MM-dd") & " " & monday.AddDays(6).ToString("yyyy-MM-dd"))
        Dim form = Open(viewsDate:=Date.Parse(viewsDate))
        Dim view = Function() Item(Of Label)(form, "Label21").Text & " " & Field(Of Date)(form, "startDate").ToString("yyyy-MM-dd") & " " & Field(Of Date)(form, "endDate").ToString("yyyy-MM-dd")

        Dim seen As New List(Of String) From {view()}
        For i = 1 To 7
            ClickTile(form, "TileBarItem2")
            seen.Add(view())
        Next
        expected.Reverse()
        ' From This Week, six Earlier clicks reach the oldest quarter, and the seventh leaves it
        ' in place. That is why the last expected view appears twice among the eight seen.
        Assert.Equal(expected.Append(expected.Last), seen)
        For i = 1 To 7
            ClickTile(form, "TileBarItem1")
        Next
        ' Seven Later clicks cover the six steps back to This Week and then stay there.
        Assert.Equal(expected.First, view())
    End Sub

    <Fact>
    Public Sub CountsFollowThePeriodAndRecountOnRefreshOnceLoaded()
        AddInterview("IV1", "Admin", monday.AddDays(-7))
        Dim form As New Form1
        ' Before the form has loaded, RefreshData does nothing, so no status is reported.
        form.RefreshData()
        Assert.Empty(statuses)
        Open(form:=form)
        ' IV1 is from last week, so this week's interview count is 0.
        Assert.Equal("0", Item(Of Label)(form, "Label9").Text)

        ClickTile(form, "TileBarItem2")
        ' One Earlier step switches to Last Week, where IV1 is counted.
        Assert.Equal("Last Week 1", Item(Of Label)(form, "Label21").Text & " " & Item(Of Label)(form, "Label9").Text)
        ClickTile(form, "TileBarItem1")
        AddInterview("IV2", "Admin", monday)
        ' TileBarItem3 returns to This Week and recounts, picking up IV2, which was added in the
        ' meantime.
        ClickTile(form, "TileBarItem3")
        Assert.Equal("This Week 1", Item(Of Label)(form, "Label21").Text & " " & Item(Of Label)(form, "Label9").Text)
        AddInterview("IV3", "Admin", monday.AddDays(1))
        ' Once the form has loaded, RefreshData recounts the current period and finds IV2 and IV3.
        form.RefreshData()
        Assert.Equal("2", Item(Of Label)(form, "Label9").Text)
    End Sub

    <Fact>
    Public Sub AManagerPicksAnActiveConsultantAndTheCountsFollow()
        AddInterview("IV1", "Sarah Mitchell", monday)
        Dim combo = Item(Of ComboBox)(Open(isManager:=False), "ComboBox1")
        ' A user who is not a manager gets no consultants to pick from.
        Assert.Empty(combo.Items)

        Dim form = Open()
        ClickTile(form, "TileBarItem4")
        combo = Item(Of ComboBox)(form, "ComboBox1")
        Assert.True(combo.Visible)
        ' Only active users are offered; the suspended one is left out.
        Assert.Equal({"Admin", "James Carter", "Sarah Mitchell"}, combo.Items.Cast(Of String))
        combo.DroppedDown = False
        Assert.Empty(TestHost.CloseDialogs(Sub() combo.SelectedItem = "Sarah Mitchell"))
        ' Choosing a consultant switches the dashboard to that user. Label2 shows their name and
        ' the counts are recomputed for them.
        Assert.Equal("Sarah Mitchell 1", Item(Of Label)(form, "Label2").Text & " " & Item(Of Label)(form, "Label9").Text)
        Assert.False(combo.Visible)
    End Sub

    <Fact>
    Public Sub TilesListTheirRowsAndADoubleClickOpensTheRow()
        ' The doubled apostrophe is SQL's escape for a single quote inside the literal.
        TestHost.Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, Username) VALUES ('OP1', 2, 'Liam O''Connor', 'Admin')")
        AddContract("OPEN1", "Admin", monday.AddDays(-30), nullDate, payPlan:=3, charge:=320, pay:=250)
        AddContract("ENDS1", "Admin", monday.AddDays(-30), monday.AddDays(2))
        AddInterview("IV1", "Admin", monday.AddHours(10))
        Dim form = Open()
        Dim grid = Item(Of DataGridView)(form, "DataGridView1")
        Dim details As String = Nothing
        ' Selects the first grid row and double-clicks the grid. The answer function handles the
        ' dialog that opens and returns its result.
        Dim openRow = Function(answer As Func(Of Form, DialogResult)) As List(Of String)
                          grid.Rows(0).Selected = True
                          Return TestHost.CloseDialogs(Sub() Raise(grid, "OnDoubleClick"), answer)
                      End Function

        Raise(Item(Of Panel)(form, "Panel10"))
        Assert.Equal({"Co OPEN1"}, GridColumn(form, "Company"))
        ' ContractId is kept as a hidden column for opening the chosen row.
        Assert.False(grid.Columns("ContractId").Visible)
        ' The dialog caption is "Contract " followed by the operative's display name.
        Assert.Equal({"Contract Liam O'Connor"}, openRow(Function(f)
                                                            details = f.Controls.Find("Details", True).FirstOrDefault?.Text
                                                            Return DialogResult.Cancel
                                                        End Function))
        Assert.Contains("Company: Co OPEN1", details)
        Assert.Contains("Hiring Manager: Alison Grant", details)
        ' An open-ended contract shows the stored null date as it is.
        Assert.Contains("End Date: 01 Jan 2000", details)
        Assert.Contains("Charge Rate: 320.00", details)
        Assert.Contains("Pay Plan: 3", details)

        Raise(Item(Of Panel)(form, "Panel14"))
        Assert.Equal({"Co ENDS1"}, GridColumn(form, "Company"))

        Raise(Item(Of Panel)(form, "Panel7"))
        Assert.Equal({"Engineer"}, GridColumn(form, "Job"))
        ' Cancel discards the edited Job, while OK writes it back to the Interviews row.
        For Each answer In {DialogResult.Cancel, DialogResult.OK}
            Assert.Equal({"Interview"}, openRow(Function(f)
                                                    Array.ForEach(f.Controls.Find("Job", True), Sub(box) box.Text = "Lead " & answer.ToString)
                                                    Return answer
                                                End Function))
            Assert.Equal(If(answer = DialogResult.OK, "Lead OK", "Engineer"), TestHost.Query("SELECT Job FROM Interviews").Rows(0)(0))
        Next
    End Sub

    <Fact>
    Public Sub TheOtherTilesHandOverToTheHostOrSayNotAvailable()
        Dim form = Open()
        Dim texts As New List(Of String)
        For Each panel In {"Panel3", "Panel4", "Panel5"}
            texts.AddRange(TestHost.CloseDialogs(Sub() Raise(Item(Of Panel)(form, panel))))
        Next
        ' Panel3 opens a host window captioned with the login user, while Panel4 and Panel5 only
        ' show a message.
        Assert.Equal({"My Candidates - Admin", "Task data not available yet", "Organiser data not available yet"}, texts)
    End Sub

    <Fact>
    Public Sub DoNotShowWritesTheLoginUsersSettingAndAutoShowDeletesIt()
        ' A setting row already exists for another user.
        TestHost.Exec("INSERT INTO Settings (SettingsId, Id, Username, StrValue1) VALUES ('S1', 252, 'Sarah Mitchell', 'Dashboard')")
        Dim form = Open()
        Assert.Empty(TestHost.CloseDialogs(Sub() Item(Of ComboBox)(form, "ComboBox1").SelectedItem = "Sarah Mitchell"))
        Dim rows = Function() String.Join(", ", TestHost.Query("SELECT Username, StrValue1 FROM Settings WHERE Id = 252 ORDER BY Username").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))

        ' Even with another consultant picked, Do Not Show adds a row for the login user, Admin.
        Assert.Empty(TestHost.CloseDialogs(Sub() Item(Of RadioButton)(form, "RadioButton2").Checked = True))
        Assert.Equal("Admin Dashboard, Sarah Mitchell Dashboard", rows())
        Assert.Empty(TestHost.CloseDialogs(Sub() Item(Of RadioButton)(form, "RadioButton1").Checked = True))
        ' Auto Show deletes only the login user's row, and the other user's row stays.
        Assert.Equal("Sarah Mitchell Dashboard", rows())
    End Sub

    ''' <summary>Plan 0 adds hours times (charge - pay), plan 3 five times, others nothing; a missing
    ''' plan counts as 0; contracts running in the period only; the sum rounds half to even.</summary>
    <Fact>
    Public Sub GetGPSumsTheWeeklyGrossProfitOfTheUsersContractsInThePeriod()
        ' The period runs from this Monday to the following Sunday, the same range passed to GetGP
        ' below.
        Dim start As New Date(2026, 3, 2)
        ' Plan 0 adds hours × (charge − pay): 37.5 × (25 − 20) = 187.5.
        AddContract("HOURLY", "Admin", New Date(2026, 1, 5), nullDate, 0, 37.5D, 25, 20)    ' 187.5
        ' Plan 3 adds 5 × (charge − pay) = 5 × (200 − 150) = 250, ignoring hours. The contract
        ' starts on the period's Sunday.
        AddContract("DAILY", "Admin", start.AddDays(6), New Date(2026, 3, 20), 3, 8, 200, 150) ' 250
        ' DBNull counts as plan 0: 9.9 × (30 − 20) = 99. The contract ends on the period's
        ' Tuesday.
        AddContract("NOPLAN", "Admin", New Date(2026, 1, 5), start.AddDays(1), DBNull.Value, 9.9D, 30, 20) ' 99
        AddContract("PLAN1", "Admin", New Date(2026, 1, 5), nullDate, 1, 40, 30, 20)
        ' A contract ending on the period's first day adds nothing; otherwise it would add 40 × 10
        ' = 400.
        AddContract("ENDED", "Admin", New Date(2026, 1, 5), start, 0, 40, 30, 20)
        AddContract("LATER", "Admin", start.AddDays(7), nullDate, 0, 40, 30, 20)
        AddContract("OTHER", "Sarah Mitchell", New Date(2026, 1, 5), nullDate, 0, 40, 30, 20)
        TestHost.Start(TestHost.NewSettings())

        ' 187.5 + 250 + 99 = 536.5, and rounding half to even gives 536.
        Assert.Equal(536, New GPEstimate().GetGP("Admin", "2026-03-02", "2026-03-08"))
        ' A user with no contracts gets 0.
        Assert.Equal(0, New GPEstimate().GetGP("James Carter", "2026-03-02", "2026-03-08"))
    End Sub
End Class
