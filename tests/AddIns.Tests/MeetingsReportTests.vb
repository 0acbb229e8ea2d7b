Imports DevExpress.XtraEditors.Repository
Imports MeetingsReport

''' <summary>005 MeetingsReport: Form1 as RSHost.exe MeetingsReport opens it, on rows made here.</summary>
<Collection("Application")>
Public Class MeetingsReportTests
    ''' <summary>
    ''' DayOfWeek counts Sunday as 0, so (d + 6) Mod 7 is the number of days since Monday. A Sunday
    ''' gives 6 and a Monday gives 0, so a Sunday still belongs to the week that began six days
    ''' earlier.
    ''' </summary>
    Private Shared ReadOnly Monday As Date = Date.Today.AddDays(-((Date.Today.DayOfWeek + 6) Mod 7))

    ''' <summary>Two teams and three users (Zoe suspended), quotes in names; meetings (Type 10) on this
    ''' week's Monday, Wednesday and Sunday afternoon, one on last Sunday and one call (Type 3).</summary>
    Private Shared Function Open(Optional settings As RSHost.HostSettings = Nothing, Optional teams As Boolean = True) As Form1
        TestHost.ResetDatabase()
        ' With teams False no Teams rows exist, and the team picker is expected to be empty and
        ' disabled.
        If teams Then TestHost.Exec("INSERT INTO Teams (TeamId, TeamName) VALUES ('T1', @p0), ('T2', @p1)", "O'Hara's Team", "Builders")
        ' U3 is the only suspended user, and both U1 and U3 belong to team T1. The team-filter
        ' test depends on this.
        TestHost.Exec("INSERT INTO Users (UserId, Username, ShortUser, Suspended, TeamId) VALUES ('U1', @p0, 'SO', 0, 'T1'), ('U2', @p1, 'AB', 0, 'T2'), ('U3', @p2, 'ZP', 1, 'T1')",
                      "Sean O'Neil", "Amy Brook", "Zoe Pike")
        TestHost.Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, Company) VALUES ('C1', 1, @p0, @p1)", "Ann Lee", "Acme Ltd")
        ' Each array gives id, Type, ItemDate, Text and Username. D2 falls on this Sunday at 15:00
        ' (the week's last day), D4 is the non-meeting call, and D5 falls before this week's
        ' Monday.
        Dim meetings As Object()() = {New Object() {"D1", 10, Monday.AddHours(9), "m1", "Sean O'Neil"}, New Object() {"D2", 10, Monday.AddDays(6).AddHours(15), "m2", "Amy Brook"},
            New Object() {"D3", 10, Monday.AddDays(2).AddHours(10), "m3", "Zoe Pike"}, New Object() {"D4", 3, Monday.AddDays(1), "call", "Amy Brook"},
            New Object() {"D5", 10, Monday.AddDays(-1).AddHours(9), "old", "Sean O'Neil"}}
        For Each m In meetings
            ' The array is passed as the whole parameter list, filling @p0 to @p4 in order.
            TestHost.Exec("INSERT INTO DiaryTable (DiaryId, ContactId, Type, ItemDate, Text, Username) VALUES (@p0, 'C1', @p1, @p2, @p3, @p4)", m)
        Next
        TestHost.Start(If(settings, TestHost.NewSettings()))
        Dim form As New Form1
        ' Show followed by DoEvents lets the Load and Shown handlers fill the pickers and dates
        ' before the caller reads them.
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Listed(item As DevExpress.XtraBars.BarEditItem) As String()
        ' Returns the texts of the combo editor behind the bar item, in the editor's own order.
        Return CType(item.Edit, RepositoryItemComboBox).Items.Select(Function(x) x.ToString).ToArray
    End Function

    ''' <summary>The Text column of the grid's rows, in order.</summary>
    Private Shared Function Texts(form As Form1) As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Text").Value.ToString).ToArray
    End Function

    Private Shared Function Report(form As Form1) As String()
        ' BarButtonItem1 runs the report, and the grid is read right after the click. The report
        ' is expected to fill the grid synchronously.
        form.BarButtonItem1.PerformClick()
        Return Texts(form)
    End Function

    <Fact>
    Public Sub OpeningListsActiveConsultantsAndTeamsForThisMondayToSundayWeek()
        Using form = Open()
            ' Only users who are not suspended are listed, sorted by name.
            Assert.Equal({"Amy Brook", "Sean O'Neil"}, Listed(form.BarEditItem2))
            Assert.Equal({"Builders", "O'Hara's Team"}, Listed(form.BarEditItem1))
            Assert.True(form.BarEditItem1.Enabled)
            Assert.Equal(DayOfWeek.Monday, CDate(form.BarEditItem3.EditValue).DayOfWeek)
            Assert.InRange(Date.Today, CDate(form.BarEditItem3.EditValue), CDate(form.BarEditItem4.EditValue))
            ' The end is exactly six days after the start, which is a Monday on or before today.
            Assert.Equal(CDate(form.BarEditItem3.EditValue).AddDays(6), form.BarEditItem4.EditValue)
            ' Active is the default consultant filter; All and Suspended start unchecked.
            Assert.True(form.BarCheckItem2.Checked)
            Assert.False(form.BarCheckItem1.Checked Or form.BarCheckItem3.Checked)
        End Using
        Using form = Open(teams:=False)
            Assert.False(form.BarEditItem1.Enabled)
            Assert.Empty(Listed(form.BarEditItem1))
        End Using
    End Sub

    <Fact>
    Public Sub ReportListsTheWeeksMeetingsOfActiveUsersNewestFirstAndRefusesAStartAfterTheEnd()
        Using form = Open()
            ' Newest first: m2 (Sunday afternoon) comes before m1 (Monday). m3 belongs to the
            ' suspended user, D4 is a call, and D5 is from last week.
            Assert.Equal({"m2", "m1"}, Report(form))
            Dim row = form.DataGridView1.Rows(0)
            Assert.Equal({"Company", "Contact", "Meeting Date", "Text", "Consultant"}, form.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name).ToArray)
            Assert.Equal({"Acme Ltd", "Ann Lee", "Amy Brook"}, {row.Cells("Company").Value, row.Cells("Contact").Value, row.Cells("Consultant").Value})
            Assert.Equal(Monday.AddDays(6).AddHours(15), row.Cells("Meeting Date").Value)

            form.BarEditItem3.EditValue = Monday.AddDays(7)
            ' A start after the end shows a message and leaves the previous rows in the grid
            ' untouched.
            Assert.Equal({"Start date is greater than the end date"}, TestHost.CloseDialogs(Sub() form.BarButtonItem1.PerformClick()))
            Assert.Equal({"m2", "m1"}, Texts(form))
            form.BarEditItem3.EditValue = Monday.AddDays(-1)
            ' Moving the start back to last Sunday brings D5 into the range, while the end stays
            ' at this Sunday.
            Assert.Equal({"m2", "m1", "old"}, Report(form))
        End Using
    End Sub

    <Fact>
    Public Sub ActiveSuspendedAndAllSwitchTheConsultantsAndTheirMeetings()
        Using form = Open()
            form.BarCheckItem3.Checked = True
            Assert.Equal({"Zoe Pike"}, Listed(form.BarEditItem2))
            ' Under Suspended, only the suspended user's meeting m3 is reported.
            Assert.Equal({"m3"}, Report(form))
            form.BarCheckItem1.Checked = True
            Assert.Equal({"Amy Brook", "Sean O'Neil", "Zoe Pike"}, Listed(form.BarEditItem2))
            ' All covers every user, newest first: m2 (Sunday), then m3 (Wednesday), then m1
            ' (Monday).
            Assert.Equal({"m2", "m3", "m1"}, Report(form))
            ' From All straight to Suspended.
            form.BarCheckItem3.Checked = True
            ' The three checks act as one choice: checking Suspended clears All as well as Active.
            Assert.Equal({False, False, True}, {form.BarCheckItem1.Checked, form.BarCheckItem2.Checked, form.BarCheckItem3.Checked})
            Assert.Equal({"m3"}, Report(form))
            ' All unchecked by itself falls back to Active.
            form.BarCheckItem1.Checked = True
            ' Unchecking All while the others are clear falls back to Active, so one filter is
            ' always chosen.
            form.BarCheckItem1.Checked = False
            Assert.True(form.BarCheckItem2.Checked)
            Assert.Equal({"Amy Brook", "Sean O'Neil"}, Listed(form.BarEditItem2))
            Assert.Equal({"m2", "m1"}, Report(form))
        End Using
    End Sub

    <Fact>
    Public Sub SuspendedWithNobodySuspendedListsNoOneAndConsultantsStillWork()
        Using form = Open()
            TestHost.Exec("UPDATE Users SET Suspended = 0")
            ' With everyone active again and the host restarted while the form stays open,
            ' checking Suspended must raise no dialog even though its list is empty.
            TestHost.Start(TestHost.NewSettings())
            Assert.Empty(TestHost.CloseDialogs(Sub() form.BarCheckItem3.Checked = True))
            Assert.Empty(Listed(form.BarEditItem2))
            Assert.Empty(Report(form))
            form.BarCheckItem2.Checked = True
            form.BarEditItem2.EditValue = "Zoe Pike"
            ' Setting the consultant refreshes the grid by itself: Texts is read without clicking
            ' the report button.
            Assert.Equal({"m3"}, Texts(form))
        End Using
    End Sub

    <Fact>
    Public Sub PickingATeamOrAConsultantListsTheirMeetings()
        Using form = Open()
            form.BarEditItem2.EditValue = "Amy Brook"
            form.BarEditItem1.EditValue = "O'Hara's Team"
            ' Picking a team clears the consultant and lists the meetings of all team members,
            ' including the suspended member's m3.
            Assert.Equal({"m3", "m1"}, Texts(form))
            Assert.Equal("", form.BarEditItem2.EditValue)
            form.BarEditItem2.EditValue = "Sean O'Neil"
            Assert.Equal({"m1"}, Texts(form))
            ' Team and consultant exclude each other: setting either one blanks the other.
            Assert.Equal("", form.BarEditItem1.EditValue)
            ' A team without users keeps the consultant's filter.
            form.BarEditItem1.EditValue = "Nobody's"
            Assert.Equal({"m1"}, Report(form))
        End Using
    End Sub

    <Fact>
    Public Sub CopyToClipboardNeedsManagerOrExportRight()
        ' Three cases are tried: manager only, export right only, and neither. Only the last is
        ' refused.
        For Each allowed In {New With {.Manager = True, .Export = False}, New With {.Manager = False, .Export = True}, New With {.Manager = False, .Export = False}}
            Dim settings = TestHost.NewSettings("Sean O'Neil", allowed.Manager)
            settings.AllowExportToClipboard = allowed.Export
            Using form = Open(settings)
                Report(form)
                ' The clipboard is preset, so a refused copy can be shown to leave it unchanged.
                Clipboard.SetText("before")
                Dim said = TestHost.CloseDialogs(Sub() form.BarButtonItem3.PerformClick())
                If allowed.Manager Or allowed.Export Then
                    Assert.Equal({"Copied to Clipboard"}, said)
                    ' Splitting on CR or LF and dropping empty pieces counts each CRLF as one
                    ' break.
                    Dim lines = Clipboard.GetText().Split({vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                    ' A header line plus the two report rows.
                    Assert.Equal(3, lines.Length)
                    ' Empty header cells are dropped before comparing, so only the named columns
                    ' are checked.
                    Assert.Equal({"Company", "Contact", "Meeting Date", "Text", "Consultant"}, lines(0).Split(vbTab).Where(Function(s) s <> "").ToArray)
                    Assert.Contains(vbTab & "m2" & vbTab & "Amy Brook", lines(1))
                    Assert.Contains(vbTab & "m1" & vbTab & "Sean O'Neil", lines(2))
                Else
                    Assert.Equal({"You do not have permission to export to the Clipboard"}, said)
                    Assert.Equal("before", Clipboard.GetText())
                End If
            End Using
        Next
    End Sub
End Class
