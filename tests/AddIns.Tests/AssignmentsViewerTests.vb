Imports DevExpress.XtraBars

''' <summary>002 AssignmentsViewer: Form1 opened as the host opens it, its ribbon items clicked.</summary>
Public Class AssignmentsViewerTests
    ''' <summary>
    ''' The date the tests store as an assignment's end when it has no end. The viewer lists such
    ''' assignments when they start on or after the range's first day.
    ''' </summary>
    Private Shared ReadOnly NoEnd As New Date(2000, 1, 1)

    ''' <summary>An operative (Descriptor 2) or other contact with a status.</summary>
    Private Shared Sub AddContact(id As String, descriptor As Integer, status As String)
        ' The parameters map in order to @p0 to @p3. The display name is built from the id, so
        ' each contact has a distinct name.
        TestHost.Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, ContactStatus) VALUES (@p0, @p1, @p2, @p3)", id, descriptor, "Name " & id, status)
    End Sub

    ''' <summary>An assignment whose Job (Description) names it in the grid.</summary>
    Private Shared Sub AddAssignment(job As String, operativeId As String, consultant As String, startDate As Date, endDate As Date)
        ' The job text fills both ContractId and Description (@p0 is used twice). It is the row's
        ' key and the value the grid's Job column shows.
        TestHost.Exec("INSERT INTO Contracts2 (ContractId, CompanyName, DisplayName, Description, OperativeId, Username, StartDate, EndDate, ChargeRate, PayRate, CandidateProvider) " &
                      "VALUES (@p0, 'Client Co', 'Client', @p0, @p1, @p2, @p3, @p4, 20, 15, 'Direct')", job, operativeId, consultant, startDate, endDate)
    End Sub

    ''' <summary>
    ''' The item is found by its Name on the form's single ribbon. Single fails the test if the
    ''' ribbon or the item is missing or appears more than once.
    ''' </summary>
    Private Shared Function Item(Of T As BarItem)(form As Form, name As String) As T
        Dim ribbon = form.Controls.OfType(Of Ribbon.RibbonControl)().Single()
        Return ribbon.Items.OfType(Of T)().Single(Function(i) i.Name = name)
    End Function

    Private Shared Function Grid(form As Form) As DataGridView
        Return form.Controls.OfType(Of DataGridView)().Single()
    End Function

    ''' <summary>
    ''' The job names are sorted so that assertions don't depend on the grid's row order.
    ''' </summary>
    Private Shared Function Listed(form As Form) As String()
        Return Grid(form).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Job").Value)).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Walks the whole control tree: first a parent's direct children of type T, then those of each
    ''' child in turn.
    ''' </summary>
    Private Shared Function Controls(Of T As Control)(parent As Control) As IEnumerable(Of T)
        Return parent.Controls.OfType(Of T)().Concat(parent.Controls.Cast(Of Control)().SelectMany(Function(c) Controls(Of T)(c)))
    End Function

    ''' <summary>
    ''' CloseDialogs returns the messages of any dialogs raised while the form is shown. Asserting
    ''' it is empty means loading raised no error.
    ''' </summary>
    Private Shared Function Open() As AssignmentsViewer.Form1
        TestHost.Start(TestHost.NewSettings())
        Dim form As New AssignmentsViewer.Form1()
        Assert.Empty(TestHost.CloseDialogs(Sub() form.Show()))
        Return form
    End Function

    <Fact>
    Public Sub OpensOnLastFullSundayToSaturdayWeekOfOperatives()
        TestHost.ResetDatabase()
        ' DayOfWeek counts from Sunday = 0. On a Wednesday that is -3-7 = -10, the Sunday of the
        ' previous week. On a Sunday it is -7, since the current week is not yet over.
        Dim sunday = Date.Today.AddDays(-CInt(Date.Today.DayOfWeek) - 7)
        Dim saturday = sunday.AddDays(6)
        AddContact("OP1", 2, "Available")
        AddContact("OP2", 2, "Gone Perm")
        AddContact("CL1", 1, "Client")
        ' Ends at 18:00 on the last day, so it is still inside the week; the end date is compared
        ' by whole day.
        AddAssignment("in week", "OP1", "Ann", sunday, saturday.AddHours(18))
        AddAssignment("no end in week", "OP1", "Bob", saturday, NoEnd)
        AddAssignment("no end after week", "OP1", "Bob", saturday.AddDays(3), NoEnd)
        AddAssignment("no end before week", "OP1", "Bob", sunday.AddDays(-1), NoEnd)
        AddAssignment("starts before", "OP1", "Ann", sunday.AddDays(-1), saturday)
        ' Ends one day after the Saturday, so it falls outside the week and is left out. Likewise,
        ' "starts before" begins on the Saturday before.
        AddAssignment("ends after", "OP1", "Ann", sunday, saturday.AddDays(1))
        AddAssignment("gone perm", "OP2", "Ann", sunday, saturday)
        AddAssignment("client", "CL1", "Ann", sunday, saturday)
        Using form = Open()
            Assert.Equal(sunday.ToString("dd MMM yyyy"), Item(Of BarEditItem)(form, "BarEditItem1").EditValue)
            Assert.Equal(saturday.ToString("dd MMM yyyy"), Item(Of BarEditItem)(form, "BarEditItem2").EditValue)
            ' "no end before week" is left out because it starts before the Sunday. The gone-perm
            ' operative and the client contact (Descriptor 1) are excluded by contact type and
            ' status.
            Assert.Equal({"in week", "no end after week", "no end in week"}, Listed(form))
            Dim visible = Grid(form).Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Select(Function(c) c.Name)
            Assert.Equal({"ClientCompany", "Client", "Job", "Operative", "ContactStatus", "StartDate", "EndDate", "Agency", "Consultant"}, visible)
        End Using
    End Sub

    <Fact>
    Public Sub LastMonthListsThePreviousCalendarMonth()
        TestHost.ResetDatabase()
        ' For example, on 15 Mar the range is 1 Feb to 28 or 29 Feb. In January, AddMonths(-1)
        ' moves to December of the year before.
        Dim first = New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(-1)
        Dim last = first.AddMonths(1).AddDays(-1)
        AddContact("OP1", 2, "Available")
        AddAssignment("whole month", "OP1", "Ann", first, last.AddHours(17))
        ' Has no end and starts on the month's last day, so it is listed. "month before" and "into
        ' this month" each cross one boundary and are left out.
        AddAssignment("no end", "OP1", "Ann", last, NoEnd)
        AddAssignment("month before", "OP1", "Ann", first.AddDays(-1), last)
        AddAssignment("into this month", "OP1", "Ann", first, last.AddDays(1))
        Using form = Open()
            Item(Of BarButtonItem)(form, "BarButtonItem3").PerformClick()
            Assert.Equal(first.ToString("dd MMM yyyy"), Item(Of BarEditItem)(form, "BarEditItem1").EditValue)
            Assert.Equal(last.ToString("dd MMM yyyy"), Item(Of BarEditItem)(form, "BarEditItem2").EditValue)
            Assert.Equal({"no end", "whole month"}, Listed(form))
        End Using
    End Sub

    <Fact>
    Public Sub ShowListingListsTheDatesPickedInTheDateBoxes()
        TestHost.ResetDatabase()
        AddContact("OP1", 2, "Available")
        AddAssignment("march", "OP1", "Ann", New Date(2024, 3, 4), New Date(2024, 3, 29))
        AddAssignment("april", "OP1", "Ann", New Date(2024, 4, 2), New Date(2024, 4, 30))
        Using form = Open()
            Dim pickers = Controls(Of DateTimePicker)(form).ToArray()
            ' The first two pickers the recursive walk finds are set as start and end. Only
            ' "march" (4 to 29 Mar) falls inside 1 to 31 Mar.
            pickers(0).Value = New Date(2024, 3, 1)
            pickers(1).Value = New Date(2024, 3, 31)
            Item(Of BarButtonItem)(form, "BarButtonItem4").PerformClick()
            Assert.Equal({"march"}, Listed(form))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedQueryShowsItsMessageAndNoListing()
        TestHost.ResetDatabase()
        TestHost.Start(TestHost.NewSettings())
        ' Makes the form's query fail on load. The Finally block renames the table back even when
        ' an assertion fails, so later tests still find it.
        TestHost.Exec("RENAME TABLE Contracts2 TO Contracts2Away")
        Try
            Using form As New AssignmentsViewer.Form1()
                ' Lower-casing makes the check independent of the case the database uses for the
                ' table name in its message.
                Assert.Contains("contracts2", TestHost.CloseDialogs(Sub() form.Show()).Single().ToLower())
                Assert.Empty(Grid(form).Rows)
            End Using
        Finally
            TestHost.Exec("RENAME TABLE Contracts2Away TO Contracts2")
        End Try
    End Sub

    <Fact>
    Public Sub ConsultantChosenInTheUsersExplorerFiltersByName()
        TestHost.ResetDatabase()
        ' The apostrophe is doubled inside the SQL literal. The chosen name therefore tests that
        ' the viewer's filter quotes it, and "ann jr" shows the match is on the whole name, not a
        ' prefix.
        TestHost.Exec("INSERT INTO Users (UserId, Username, ShortUser) VALUES ('U1', 'Ann O''Neill', 'AO'), ('U2', 'Bob', 'BO')")
        AddContact("OP1", 2, "Available")
        Dim sunday = Date.Today.AddDays(-CInt(Date.Today.DayOfWeek) - 7)
        AddAssignment("ann", "OP1", "Ann O'Neill", sunday, sunday)
        AddAssignment("ann jr", "OP1", "Ann O'Neill Jr", sunday, sunday)
        AddAssignment("bob", "OP1", "Bob", sunday, sunday)
        Using form = Open()
            Dim page = form.Controls.OfType(Of Ribbon.RibbonControl)().Single().Controls.OfType(Of TabControl)().Single().TabPages(0)
            Dim allConsultants = Item(Of BarCheckItem)(form, "BarCheckItem1")
            ' Clicks the Users button, then either picks the name in the dialog's ListBox and
            ' answers OK, or answers Cancel when given Nothing. It returns the titles of the
            ' dialogs closed.
            Dim pick = Function(user As String) TestHost.CloseDialogs(Sub() Item(Of BarButtonItem)(form, "BarButtonItem1").PerformClick(),
                Function(f)
                    If user Is Nothing Then Return DialogResult.Cancel
                    f.Controls.OfType(Of ListBox)().Single().SelectedItem = user
                    Return DialogResult.OK
                End Function)
            Assert.Equal({"Users"}, pick("Ann O'Neill"))
            Assert.Equal({"ann"}, Listed(form))
            Assert.Equal("Ann O'Neill", page.Text)
            Assert.False(allConsultants.Checked)
            ' Cancelling the Users dialog leaves both the filter and the tab's caption as they
            ' were.
            pick(Nothing)
            Assert.Equal({"ann"}, Listed(form))
            Assert.Equal("Ann O'Neill", page.Text)
            ' Ticking the all-consultants item clears the name filter and renames the tab.
            allConsultants.Checked = True
            Assert.Equal({"ann", "ann jr", "bob"}, Listed(form))
            Assert.Equal("All Consultants", page.Text)
        End Using
    End Sub
End Class
