Imports System.Reflection
Imports ControlForms
Imports Crownwood.DotNetMagic.Controls

Public Class ControlFormsTests
    Implements IDisposable

    ''' <summary>
    ''' Computed once per test instance from today's date, so every expected week in these tests is
    ''' relative to the Sunday ending the current week rather than a fixed date.
    ''' </summary>
    Private ReadOnly Sunday As Date = ThisSunday()
    Private main As ControlMain

    ''' <summary>
    ''' Moves forward to the next Sunday, or stays put on a Sunday. For example, a Wednesday has
    ''' DayOfWeek 3, so (7 - 3) Mod 7 = 4 days are added. A Sunday has DayOfWeek 0, so 7 Mod 7 = 0
    ''' keeps today. A Saturday gets 1.
    ''' </summary>
    Private Shared Function ThisSunday() As Date
        Dim today = Date.Today
        Return today.AddDays((7 - CInt(today.DayOfWeek)) Mod 7)
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a reset database seeded
    ''' with two users, one client contact (CL1) and one candidate contact (CA1, with payroll PR1),
    ''' and contracts C1 for Admin and C2 for Ann.
    ''' </summary>
    Public Sub New()
        TestHost.ResetDatabase()
        Exec("INSERT INTO Users (UserId, Username, ShortUser) VALUES ('U1', 'Admin', 'ADM'), ('U2', 'Ann', 'ANN')")
        Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, CompanyId, Company, JobTitle, MobileTel) VALUES " &
             "('CL1', 1, 'Helen Brooks', 'CO1', 'Northgate', 'Manager', ''), ('CA1', 2, 'Dan Hughes', '', '', 'Joiner', '07700 1')")
        Exec("INSERT INTO Candidates (ContactId, PayRollNo) VALUES ('CA1', 'PR1')")
        Contract("C1", "Admin", "Northgate", "Cover")
        Contract("C2", "Ann", "Riverside", "Groundworks")
    End Sub

    ''' <summary>
    ''' Closes the add-in answering No to any prompt, so unsaved changes from a test are dropped
    ''' rather than written. Contact windows opened by a test are then disposed so they do not leak
    ''' into the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If main IsNot Nothing AndAlso Not main.IsDisposed Then CloseDialogs(Sub() main.Close(), Function(f) DialogResult.No)
        ' The open forms are copied to a list first because disposing a form changes
        ' Application.OpenForms while it is being enumerated.
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is RSHost.ContactWindow Then f.Dispose()
        Next
    End Sub

    Private Shared Sub Contract(id As String, user As String, company As String, description As String)
        ' Every contract gets ClientId CL1 and CompanyId CO1; the company argument only sets
        ' CompanyName, which is what the tree and summary group and show.
        Exec("INSERT INTO Contracts2 (ContractId, ClientId, CompanyId, CompanyName, Description, Username) VALUES (@p0, 'CL1', 'CO1', @p1, @p2, @p3)", id, company, description, user)
    End Sub

    ''' <summary>
    ''' Unset start and end dates become DBNull, so a booking without dates has no start or end at
    ''' all. Every booking gets BasicPay 9.5, BasicHours 30, the same mobile number and the name "Op
    ''' " plus the operative id.
    ''' </summary>
    Private Shared Sub Booking(id As String, contract As String, operative As String, week As Date, Optional startDate As Object = Nothing, Optional endDate As Object = Nothing, Optional mon As Boolean = False)
        Exec("INSERT INTO OperativesTime (Id, ContractId, OperativeId, OperativeName, MobileTel, WeekEnding, StartDate, EndDate, Mon, BasicPay, BasicHours) " &
             "VALUES (@p0, @p1, @p2, @p3, '07700 1', @p4, @p5, @p6, @p7, 9.5, 30)", id, contract, operative, "Op " & operative, week,
             If(startDate, DBNull.Value), If(endDate, DBNull.Value), mon)
    End Sub

    ''' <summary>Starts the host on the test database and ControlForms as RSHost.exe does.</summary>
    Private Function Open(Optional login As String = "Admin", Optional showAvailability As Boolean = True) As ControlMain
        ' The settings carry the login that decides whose contracts are shown first and whether
        ' availability is written when a bookings tab closes.
        Dim settings = NewSettings(login)
        settings.ShowAvailability = showAvailability
        TestHost.Start(settings)
        ' main is assigned inside the action so that any dialog raised while the add-in starts is
        ' caught; the assertion requires that none appears.
        Assert.Empty(CloseDialogs(Sub() main = DirectCast(RSHost.Host.StartAddIn("ControlForms", Nothing), ControlMain)))
        ' Lets queued window messages run so the forms are fully laid out and populated before a
        ' test inspects them.
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>A private or Friend member (field or property) of one of the add-in's forms.</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        ' The loop walks up the base types because reflection on the concrete type does not return
        ' private members declared on its bases. A property is tried before a field of the same
        ' name.
        Dim type = target.GetType()
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        While type IsNot Nothing
            Dim p = type.GetProperty(name, flags)
            If p IsNot Nothing Then Return DirectCast(p.GetValue(target), T)
            Dim f = type.GetField(name, flags)
            If f IsNot Nothing Then Return DirectCast(f.GetValue(target), T)
            type = type.BaseType
        End While
        ' Reached only when no type in the chain has a property or field of that name.
        Throw New MissingMemberException(name)
    End Function

    ''' <summary>Clicks a button or menu item whose path shows no message (a message fails the test).</summary>
    Private Shared Sub Click(item As Object)
        ' The late-bound PerformClick lets this accept tool strip items, menu items and buttons
        ' alike.
        Assert.Empty(CloseDialogs(Sub() item.PerformClick()))
    End Sub

    Private Shared Sub Handle(target As Object, name As String, ParamArray args() As Object)
        ' Calls an event handler by name so the tests can raise drag-drop, double-click and
        ' calendar events directly. Only methods visible on the object's own type are searched,
        ' and exceptions thrown inside arrive wrapped by reflection.
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    Private Function Panel() As ContractPanel
        Return Member(Of ContractPanel)(main, "ContractPanel")
    End Function

    Private Function Tree() As TreeView
        Return Member(Of TreeView)(Panel(), "TreeView1")
    End Function

    Private Function Pages() As TabPageCollection
        ' leaf2 is the tab group that holds the Help page, each contract's bookings tab and the
        ' list views opened from the toolbar.
        Return Member(Of TabGroupLeaf)(main, "leaf2").TabPages
    End Function

    ''' <summary>
    ''' Flattens the first two levels below each root into one string such as "All Users |
    ''' Northgate: Cover | Riverside: Groundworks": root text, then each company with its contract
    ''' names joined by commas.
    ''' </summary>
    Private Function NodeTexts() As String
        Dim texts As New List(Of String)
        For Each node As TreeNode In Tree().Nodes
            texts.Add(node.Text)
            For Each company As TreeNode In node.Nodes
                texts.Add(company.Text & ": " & String.Join(", ", company.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
            Next
        Next
        Return String.Join(" | ", texts)
    End Function

    Private Function Button(name As String) As ToolStripItem
        Return Member(Of ToolStripItem)(main, name)
    End Function

    ''' <summary>The user drop-down's items: the users of CustomTables, then "All Users".</summary>
    Private Function Users() As ToolStripItemCollection
        ' Indexes used by the tests: 0 is Admin, 1 is Ann, 2 is "All Users".
        Return Member(Of ToolStripDropDownButton)(main, "ToolStripDropDownButton1").DropDownItems
    End Function

    <Fact>
    Public Sub Opening_ShowsTheUsersContractsThisWeekAndTheHelpTab()
        Dim status As New List(Of String)
        ' OnShowStatus is a shared event, so the handler is removed in Finally; a failing Open
        ' would otherwise leave it collecting status for later tests.
        Dim listen As SoldeTec.Application.StringEventHandler = Sub(s, e) status.Add(e.Data)
        AddHandler SoldeTec.Application.OnShowStatus, listen
        Try
            Open()
        Finally
            RemoveHandler SoldeTec.Application.OnShowStatus, listen
        End Try
        ' Only Admin's contract is in the tree at first, because the login is Admin.
        Assert.Equal("Admin | Northgate: Cover", NodeTexts())
        Assert.Equal("Control Forms Ready", status.Last())
        ' ToolStripButton2 is the this-week button and starts checked.
        Assert.True(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
        Assert.Equal(Sunday.ToString("ddd dd MMM yyyy"), Member(Of TextBox)(Panel(), "TextBox1").Text)
        Assert.Equal(New String() {"Admin", "Ann", "All Users"}, Users().Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        Assert.NotNull(Pages()("Help"))

        ' Choosing All Users lists both contracts, and choosing Ann narrows the tree to her one
        ' contract.
        Click(Users()(2))
        Assert.Equal("All Users | Northgate: Cover | Riverside: Groundworks", NodeTexts())
        Click(Users()(1))
        Assert.Equal("Ann | Riverside: Groundworks", NodeTexts())
    End Sub

    <Fact>
    Public Sub WeekButtonsAndCalendar_ChangeTheWeekToItsSunday()
        Open()
        Dim weekText = Member(Of TextBox)(Panel(), "TextBox1")
        ' ToolStripButton1 steps back one week and becomes the checked button; ToolStripButton3
        ' steps forward and unchecks the this-week button.
        Click(Button("ToolStripButton1"))
        Assert.Equal(Sunday.AddDays(-7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Assert.True(DirectCast(Button("ToolStripButton1"), ToolStripButton).Checked)
        Click(Button("ToolStripButton3"))
        Assert.Equal(Sunday.AddDays(7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Assert.False(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
        ' A Wednesday picked on the calendar selects the Sunday after it; a Sunday itself.
        Dim wednesday = Sunday.AddDays(-11)
        ' Sunday minus 14 is a Sunday, so Sunday minus 11 is the Wednesday of the week ending
        ' Sunday minus 7, which is the date expected in the week box.
        Handle(Panel(), "MonthCalendar1_DateSelected", Nothing, New DateRangeEventArgs(wednesday, wednesday))
        Assert.Equal(Sunday.AddDays(-7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Handle(Panel(), "MonthCalendar1_DateSelected", Nothing, New DateRangeEventArgs(Sunday, Sunday))
        Assert.Equal(Sunday.ToString("ddd dd MMM yyyy"), weekText.Text)
        ' Picking the current Sunday again re-checks the this-week button.
        Assert.True(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
    End Sub

    Private Function Dataset() As DataSet
        ' The add-in's in-memory data; edits here reach the database only when ToolStripButton6
        ' saves.
        Return SoldeTec.Application.ActiveDocument.DataObject.GetDataSet()
    End Function

    Private Function SelectContract(id As String) As TreeNode
        ' Searches only under the first root node; contract nodes carry their ContractId in Tag.
        ' First throws when the contract is not in the tree.
        Dim node = Tree().Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(c) c.Nodes.Cast(Of TreeNode)).First(Function(n) CStr(n.Tag) = id)
        Tree().SelectedNode = node
        Return node
    End Function

    Private Function Drop(target As Object, handler As String, data As String) As List(Of String)
        ' The drop data is comma-separated text; the tests put the contact id after a leading 0.
        Dim args As New DragEventArgs(New DataObject(DataFormats.CommaSeparatedValue, data), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Return CloseDialogs(Sub() Handle(target, handler, Nothing, args))
    End Function

    <Fact>
    Public Sub DroppingAClient_CreatesAContractWithItsDefaultsAndOpensIt()
        Open()
        Click(Users()(2))
        ' CA1 is refused as a client, and the dataset still holds only C1 and C2.
        Assert.Equal(New String() {"You must drag in a Client"}, Drop(Panel(), "Treeview1_DragDrop", "0,CA1"))
        Assert.Equal(2, Dataset().Tables("Contracts2").Rows.Count)

        ' Dropping CL1 opens a dialog titled after the client's company. The new row gets a
        ' placeholder description, the client's name, the logged-in user, Active status, 7.5
        ' standard hours and the current week's Sunday.
        Assert.Equal(New String() {"Contract - Northgate"}, Drop(Panel(), "Treeview1_DragDrop", "0,CL1"))
        Dim row = Dataset().Tables("Contracts2").Select("Description = 'No Job Description'").Single()
        Assert.Equal({"CL1", "Helen Brooks", "Admin", "Active"}, {row("ClientId"), row("DisplayName"), row("Username"), row("Status")})
        Assert.Equal(7.5D, row("StandardHours"))
        Assert.Equal(Sunday, row("CurrentWeekEnd"))
        Assert.Contains("Northgate: Cover, No Job Description", NodeTexts())
        ' The week picked on the calendar is the next new contract's week.
        Handle(Panel(), "MonthCalendar1_DateSelected", Nothing, New DateRangeEventArgs(Sunday.AddDays(7), Sunday.AddDays(7)))
        Drop(Panel(), "Treeview1_DragDrop", "0,CL1")
        ' Sorted by CurrentWeekEnd, the two contracts created by dropping CL1 carry this Sunday
        ' and the next one picked on the calendar.
        Assert.Equal({CObj(Sunday), Sunday.AddDays(7)}, Dataset().Tables("Contracts2").Select("ClientId = 'CL1' AND ContractId NOT IN ('C1', 'C2')", "CurrentWeekEnd").Select(Function(r) r("CurrentWeekEnd")).ToArray())
        ' After saving, the first contract created (row(0)) is in the database under Admin, and a
        ' log entry is written against the client.
        Click(Button("ToolStripButton6"))
        Assert.Equal("Admin", Query("SELECT Username FROM Contracts2 WHERE ContractId = @p0", row(0)).Rows(0)(0))
        Assert.Equal("New Contract set up", Query("SELECT Subject FROM LogItems WHERE ItemId = 'CL1'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub TreeMenu_ShowsAndClearsEndDate_DeletesWithBookings_CollapsesAndExpands()
        ' Every contract gets an end date here, and C1 gets a booking so that deleting it can be
        ' checked against its bookings.
        Exec("UPDATE Contracts2 SET EndDate = @p0", Sunday)
        Booking("B1", "C1", "CA1", Sunday)
        Open()
        SelectContract("C1")
        Dim seen = CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem1").PerformClick(),
            Function(f)
                ' Finds the edit panel whose label reads EndDate and unticks its date picker,
                ' which is expected to store a null end date.
                Fields(Of Panel)(f).Single(Function(p) p.Controls.Count = 2 AndAlso p.Controls(0).Text = "EndDate").Controls.OfType(Of DateTimePicker).Single().Checked = False
                Fields(Of Button)(f).Single(Function(b) b.Text = "OK").PerformClick()
                Return DialogResult.OK
            End Function)
        Assert.Equal(New String() {"Contract - Northgate"}, seen)
        Assert.True(Dataset().Tables("Contracts2").Rows.Find("C1").IsNull("EndDate"))

        ' MenuItem4 collapses the root; MenuItem5 expands the company nodes below it.
        Member(Of MenuItem)(Panel(), "MenuItem4").PerformClick()
        Assert.False(Tree().Nodes(0).IsExpanded)
        Member(Of MenuItem)(Panel(), "MenuItem5").PerformClick()
        Assert.True(Tree().Nodes(0).Nodes(0).IsExpanded)

        SelectContract("C1")
        ' Answering No leaves the contract and its one booking in place.
        CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem3").PerformClick(), Function(f) DialogResult.No)
        Assert.Equal(1, Query("SELECT * FROM OperativesTime").Rows.Count)
        SelectContract("C1")
        ' Answering Yes deletes the contract together with its bookings and then reports the
        ' deletion by job description. The tree is left with only the root.
        seen = CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem3").PerformClick(), Function(f) DialogResult.Yes)
        Assert.Equal(New String() {"Are you sure you want to delete this Contract and Operatives?", "Job Cover deleted"}, seen)
        Assert.Equal(0, Query("SELECT * FROM OperativesTime").Rows.Count)
        Assert.Equal(0, Query("SELECT * FROM Contracts2 WHERE ContractId = 'C1'").Rows.Count)
        Assert.Equal("Admin", NodeTexts())
    End Sub

    Private Function OpenContract(id As String) As ListOperatives
        SelectContract(id)
        ' Double-clicking the selected node opens the contract's bookings tab without showing any
        ' dialog.
        Assert.Empty(CloseDialogs(Sub() Handle(Panel(), "TreeView1_DoubleClick", Nothing, EventArgs.Empty)))
        Application.DoEvents()
        ' The tab is found by a Text equal to the contract id, and its Tag holds the bookings
        ' form.
        Return DirectCast(Pages().Cast(Of TabPage).Single(Function(p) p.Text = id).Tag, ListOperatives)
    End Function

    Private Shared Function Shown(bookings As ListOperatives, column As String) As String()
        ' Reads through the form's BindingSource, so only rows it currently exposes, in its order,
        ' are returned as strings.
        Return Member(Of BindingSource)(bookings, "BindingSource1").Cast(Of DataRowView).Select(Function(r) r(column).ToString).ToArray()
    End Function

    ''' <summary>
    ''' Depth-first over all nested controls; the starting control itself is never included.
    ''' </summary>
    Private Shared Function Fields(Of T As Control)(form As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In form.Controls
            If TypeOf c Is T Then found.Add(DirectCast(c, T))
            found.AddRange(Fields(Of T)(c))
        Next
        Return found
    End Function

    ''' <summary>Fills one field of a RowEditor dialog (NewContract, Operative) and clicks OK.</summary>
    Private Shared Function EditField(column As String, value As String) As Func(Of Form, DialogResult)
        Return Function(f)
                   ' A RowEditor field is a panel holding exactly a label and an editor, so the
                   ' label text identifies the column and the second control takes the value.
                   Fields(Of Panel)(f).Single(Function(p) p.Controls.Count = 2 AndAlso p.Controls(0).Text = column).Controls(1).Text = value
                   Fields(Of Button)(f).Single(Function(b) b.Text = "OK").PerformClick()
                   Return DialogResult.OK
               End Function
    End Function

    <Fact>
    Public Sub OpeningAContract_ShowsItsWeek_OrCopiesTheRunningBookingsForward()
        ' Expected copying into this week, traced from the dates. B0 is on another contract. B1
        ' runs from two weeks back to 30 days ahead, so it is copied. B2 ended yesterday. B3 has
        ' no dates and is not copied. B4 starts next week. B5 ends on this Sunday and still counts
        ' as running.
        Booking("B0", "C2", "CA1", Sunday)
        Booking("B1", "C1", "CA1", Sunday.AddDays(-7), Sunday.AddDays(-14), Sunday.AddDays(30), mon:=True)
        Booking("B2", "C1", "CA2", Sunday.AddDays(-7), Nothing, Sunday.AddDays(-1))
        Booking("B3", "C1", "CA3", Sunday.AddDays(-7))
        Booking("B4", "C1", "CA4", Sunday.AddDays(-7), Sunday.AddDays(7), Sunday.AddDays(60))
        Booking("B5", "C1", "CA5", Sunday.AddDays(-7), Nothing, Sunday)
        Open()
        ' This week has no bookings yet: those still running on Sunday are copied in, hours cleared.
        Dim bookings = OpenContract("C1")
        Assert.Equal({"Op CA1", "Op CA5"}, Shown(bookings, "OperativeName").OrderBy(Function(n) n).ToArray())
        Dim copied = Dataset().Tables("OperativesTime").Select("OperativeId = 'CA1' AND Id <> 'B1' AND ContractId = 'C1'").Single()
        ' The copy keeps pay, day ticks and end date, but BasicHours goes from 30 to 0. The
        ' contract's current week moves to this Sunday.
        Assert.Equal({CObj(Sunday), "C1", 9.5D, 0D, True, CObj(Sunday.AddDays(30))}, {copied("WeekEnding"), copied("ContractId"), copied("BasicPay"), copied("BasicHours"), copied("Mon"), copied("EndDate")})
        Assert.Equal(Sunday, Dataset().Tables("Contracts2").Rows.Find("C1")("CurrentWeekEnd"))
        ' Last week already has its bookings: they are shown as they are.
        Click(Button("ToolStripButton1"))
        Assert.Equal(5, Shown(bookings, "Id").Length)
        Assert.Contains("B1", Shown(bookings, "Id"))
        Click(Button("ToolStripButton6"))
        ' Saving writes only the two copied bookings for this week.
        Assert.Equal(2, Query("SELECT * FROM OperativesTime WHERE ContractId = 'C1' AND WeekEnding = @p0", Sunday).Rows.Count)
    End Sub

    <Fact>
    Public Sub Bookings_AddedByDropOrWithoutOperative_AndEditedByDoubleClick_AreSaved()
        ' CA9 has no contact row; the booking exists only to sit first in the grid.
        Booking("B1", "C1", "CA9", Sunday)
        Open()
        Dim bookings = OpenContract("C1")
        ' Dropping CA1 opens the operative dialog and fills payroll number from Candidates, plus
        ' job title and mobile from Contacts. The start date is the displayed week's Sunday.
        Assert.Equal(New String() {"Operative - Dan Hughes"}, Drop(bookings, "DataGridView1_DragDrop", "0,CA1"))
        Dim added = Dataset().Tables("OperativesTime").Select("OperativeId = 'CA1'").Single()
        Assert.Equal({"C1", "PR1", "Joiner", "07700 1"}, {added("ContractId"), added("PayRollNo"), added("JobTitle"), added("MobileTel")})
        Assert.Equal(Sunday, added("StartDate"))
        ' The unnamed booking takes the name "Booking".
        Assert.Equal(New String() {"Operative - Booking"}, CloseDialogs(Sub() Member(Of ToolStripMenuItem)(bookings, "AddUnNamedOperativeToolStripMenuItem").PerformClick()))
        Assert.Equal({"Op CA9", "Dan Hughes", "Booking"}, Shown(bookings, "OperativeName"))

        Dim grid = Member(Of DataGridView)(bookings, "DataGridView1")
        ' Row 2 is the unnamed booking; setting CurrentCell makes it the row the double-click
        ' edits.
        grid.CurrentCell = grid.Rows(2).Cells("OperativeName")
        CloseDialogs(Sub() Handle(bookings, "DataGridView1_DoubleClick", Nothing, EventArgs.Empty), EditField("OperativeName", "Relief cover"))
        Click(Button("ToolStripButton6"))
        Assert.Equal({"Dan Hughes", "Op CA9", "Relief cover"}, Query("SELECT OperativeName FROM OperativesTime WHERE WeekEnding = @p0 ORDER BY OperativeName", Sunday).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())
        ' Saving logs one contract line and one assignment line for the dropped operative, ordered
        ' by Type.
        Assert.Equal({"Contracted to Northgate. Job: Cover", "Dan Hughes assigned to Job: Cover"}, Query("SELECT Subject FROM LogItems ORDER BY Type").Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())
    End Sub

    <Fact>
    Public Sub RatesHoursAndTicks_SetTheSelectedRows_AndSaveSaysWhen()
        Booking("B1", "C1", "CA1", Sunday)
        Booking("B2", "C1", "CA2", Sunday, mon:=True)
        Open()
        Dim bookings = OpenContract("C1")
        Dim grid = Member(Of DataGridView)(bookings, "DataGridView1")
        ' Both bookings are selected so every menu action below applies to each of them.
        grid.Rows(0).Selected = True
        grid.Rows(1).Selected = True
        ' Fills the dialog's numeric boxes in their control order, so the values are given in that
        ' order: pay then charge for overtime 2.
        Dim enter = Function(values() As Decimal) New Func(Of Form, DialogResult)(
            Function(f)
                Dim boxes = Fields(Of NumericUpDown)(f)
                For n = 0 To boxes.Count - 1
                    boxes(n).Value = values(n)
                Next
                Return DialogResult.OK
            End Function)
        Assert.Equal(New String() {"Enter Overtime 2 Pay/Charge"}, CloseDialogs(Sub() Member(Of ToolStripMenuItem)(bookings, "OverTimeRate2ToolStripMenuItem").PerformClick(), enter({12.5D, 18D})))
        CloseDialogs(Sub() Member(Of ToolStripMenuItem)(bookings, "BasicHoursToolStripMenuItem").PerformClick(), enter({37.5D}))
        Click(Member(Of ToolStripMenuItem)(bookings, "SetTicksOnSelectedToolStripMenuItem"))
        Assert.Equal({"True", "True"}, Shown(bookings, "Sun"))
        Dim status As New List(Of String)
        Dim listen As SoldeTec.Application.StringEventHandler = Sub(s, e) status.Add(e.Data)
        AddHandler SoldeTec.Application.OnShowStatus, listen
        Try
            ' Saving shows no dialog and reports the time in the status text instead.
            Assert.Empty(CloseDialogs(Sub() Button("ToolStripButton6").PerformClick()))
        Finally
            RemoveHandler SoldeTec.Application.OnShowStatus, listen
        End Try
        Assert.StartsWith("Data Saved at ", status.Last())
        Dim saved = Query("SELECT OT2Pay, OT2Charge, BasicHours, Tue, Sun FROM OperativesTime ORDER BY Id")
        For Each row As DataRow In saved.Rows
            ' Both rows saved identical rates, hours and ticks, including the Tuesday that neither
            ' booking had before.
            Assert.Equal({12.5D, 18D, 37.5D, True, True}, row.ItemArray)
        Next
        ' Only the second row's ticks are expected to clear: row 0 keeps Monday ticked, row 1
        ' loses it.
        grid.Rows(1).Selected = True
        Click(Member(Of ToolStripMenuItem)(bookings, "ClearTicksOnSelectedToolStripMenuItem"))
        Assert.Equal({"True", "False"}, Shown(bookings, "Mon"))
    End Sub
    Private Sub CloseTab(title As String)
        Dim leaf = Member(Of TabGroupLeaf)(main, "leaf2")
        leaf.TabPages(title).Selected = True
        ' The tab control has exactly one tool strip, whose "Close" item closes the selected page.
        Dim strip = leaf.TabControl.Controls.OfType(Of ToolStrip).Single()
        Click(strip.Items("Close"))
    End Sub

    <Fact>
    Public Sub CurrentOperatives_ListsTheWeeksOperativesOnTheUsersContracts_AndSaveWorksWhileOpen()
        Booking("B1", "C1", "CA1", Sunday)
        Booking("B2", "C2", "CA2", Sunday)
        Booking("B3", "C1", "CA3", Sunday.AddDays(-7))
        Open()
        ' ToolStripButton4 opens the Current Operatives page. Its grid lists only bookings of the
        ' shown week on the shown user's contracts, and follows changes of user and week.
        Click(Button("ToolStripButton4"))
        Dim page = Pages()("Current Operatives")
        Dim grid = Member(Of DataGridView)(page.Tag, "DataGridView1")
        Dim names = Function() grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("OperativeName").Value & "@" & r.Cells("CompanyName").Value).ToArray()
        Assert.Equal({"Op CA1@Northgate"}, names())
        Click(Users()(2))
        Assert.Equal({"Op CA1@Northgate", "Op CA2@Riverside"}, names())
        Click(Button("ToolStripButton1"))
        Assert.Equal({"Op CA3@Northgate"}, names())

        ' A change made while the list is open must still save without any dialog.
        Dataset().Tables("Contracts2").Rows.Find("C1")("PurchaseRef") = "PO-9"
        Assert.Empty(CloseDialogs(Sub() Button("ToolStripButton6").PerformClick()))
        Assert.Equal("PO-9", Query("SELECT PurchaseRef FROM Contracts2 WHERE ContractId = 'C1'").Rows(0)(0))

        CloseTab("Current Operatives")
        Assert.Null(Pages()("Current Operatives"))
        ' Closing the tab disposes its form. Switching user afterwards must show no error from the
        ' closed list.
        Assert.True(DirectCast(page.Tag, Form).IsDisposed)
        Assert.Empty(CloseDialogs(Sub() Users()(0).PerformClick()))
    End Sub

    <Fact>
    Public Sub ContractsSummary_ListsTheUsersContractsByCompany_AndFollowsTheUser()
        Contract("C3", "Admin", "Acme", "Cleaning")
        Open()
        ' The summary lists contracts ordered by company name, so Acme comes before Northgate, and
        ' it follows the chosen user.
        Click(Member(Of ToolStripMenuItem)(main, "ToolStripMenuItem1"))
        Dim summary = DirectCast(Pages()("Contracts Summary").Tag, ListContracts)
        Dim grid = Fields(Of DataGridView)(summary).Single()
        Dim rows = Function() grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("CompanyName").Value & "/" & r.Cells("Description").Value).ToArray()
        Assert.Equal({"Acme/Cleaning", "Northgate/Cover"}, rows())
        Click(Users()(1))
        Assert.Equal({"Riverside/Groundworks"}, rows())
        CloseTab("Contracts Summary")
        ' After its tab closes the summary form is disposed, and a later user change must not
        ' reach it.
        Assert.True(summary.IsDisposed)
        Assert.Empty(CloseDialogs(Sub() Users()(2).PerformClick()))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ClosingABookingsTab_WritesItsTickedDaysToAvailability_WhenTheSettingIsOn(showAvailability As Boolean)
        Contract("C3", "Admin", "Acme", "Cleaning")
        Booking("B1", "C1", "CA1", Sunday, mon:=True)
        Booking("B3", "C3", "CA3", Sunday, mon:=True)
        ' Availability rows are Id, date, contact, status and contract. Sunday minus 5 is Tuesday
        ' and minus 4 is Wednesday: A1 books CA1 on C1 on Tuesday, A2 books CA1 on C2 on
        ' Wednesday, and A3 marks CA2 available.
        Exec("INSERT INTO Availability VALUES ('A1', @p0, 'CA1', 'Booked', 'C1'), ('A2', @p1, 'CA1', 'Booked', 'C2'), ('A3', @p0, 'CA2', 'Available', NULL)", Sunday.AddDays(-5), Sunday.AddDays(-4))
        Open(showAvailability:=showAvailability)
        OpenContract("C1")
        OpenContract("C3")
        ' Closing one of two bookings tabs saves, and the save updates the other tab's days too.
        CloseTab("Northgate - Cover")
        Assert.Null(Pages()("Northgate - Cover"))
        Dim rows = Query("SELECT ContactId, DateAvailable, Status, ContractId FROM Availability ORDER BY DateAvailable, ContactId").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & CDate(r(1)).ToString("MM-dd") & "/" & r(2) & "/" & r(3).ToString).ToArray()
        ' Sunday minus 6 is the Monday of the shown week, the day both bookings have ticked.
        Dim monday = Sunday.AddDays(-6).ToString("MM-dd") & "/Booked/C1"
        Dim tuesday = Sunday.AddDays(-5).ToString("MM-dd")
        Dim wednesday = "CA1/" & Sunday.AddDays(-4).ToString("MM-dd") & "/Booked/C2"
        ' With the setting on, the ticked Monday is booked for both CA1 on C1 and CA3 on C3. CA1's
        ' unticked Tuesday row for C1 is removed, while rows for another contract or with no
        ' contract are kept.
        If showAvailability Then
            ' Monday is ticked: booked on C1. Tuesday is not: freed from C1. Wednesday is C2's.
            Assert.Equal({"CA1/" & monday, "CA3/" & monday.Replace("C1", "C3"), "CA2/" & tuesday & "/Available/", wednesday}, rows)
        Else
            ' With the setting off, closing the tab leaves the three seeded rows unchanged.
            Assert.Equal({"CA1/" & tuesday & "/Booked/C1", "CA2/" & tuesday & "/Available/", wednesday}, rows)
        End If
    End Sub

    <Fact>
    Public Sub Export_IsForAdminOnly_AndWritesAllContractsAndBookings()
        Booking("B1", "C2", "CA1", Sunday.AddDays(-70))
        Open("Ann")
        ' ToolStripButton8 exports and is hidden for Ann. Closing with no changes needs no answer
        ' before Admin opens again.
        Assert.False(Button("ToolStripButton8").Available)
        CloseDialogs(Sub() main.Close())
        Open()
        Assert.True(Button("ToolStripButton8").Available)
        ' A folder of its own: Mono's file dialog breaks when closed while it makes thumbnails of images.
        Dim folder = Path.Combine(Path.GetTempPath(), "ControlFormsExport")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "export.xml")
        ' Setting FileName beforehand makes it the path the dialog returns.
        Member(Of SaveFileDialog)(main, "SaveFileDialog1").FileName = file
        ' The file dialog keeps the name given and is answered with its own Save button.
        Dim seen = CloseDialogs(Sub() Button("ToolStripButton8").PerformClick(),
            Function(f)
                ' Any other dialog, such as the final message, is answered OK. The Save button is
                ' matched with its accelerator ampersand removed.
                If f.Text <> "Save As" Then Return DialogResult.OK
                Fields(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                Return f.DialogResult
            End Function)
        Assert.Equal("Control Forms data exported to " & file, seen.Last())
        Dim exported As New DataSet
        exported.ReadXml(file)
        ' The export holds every contract regardless of user, and bookings from weeks long before
        ' the current one.
        Assert.Equal({"C1", "C2"}, exported.Tables("Contracts2").Rows.Cast(Of DataRow).Select(Function(r) r("ContractId")).OrderBy(Function(x) x).ToArray())
        Assert.Equal("B1", exported.Tables("OperativesTime").Rows(0)("Id"))
    End Sub

    <Fact>
    Public Sub SendText_LogsTheText_AndShowOperative_OpensTheContact()
        Booking("B1", "C1", "CA1", Sunday)
        Open()
        Dim bookings = OpenContract("C1")
        Dim grid = Member(Of DataGridView)(bookings, "DataGridView1")
        grid.CurrentCell = grid.Rows(0).Cells("OperativeName")
        grid.Rows(0).Selected = True
        ' The dialog is a QuickText form; filling its Message box and answering OK sends the text.
        Dim seen = CloseDialogs(Sub() Member(Of ToolStripMenuItem)(bookings, "SendSMSTextToSelectedOpearativeToolStripMenuItem").PerformClick(),
            Function(f)
                DirectCast(f, RSHost.QuickText).Message.Text = "Start 8am"
                Return DialogResult.OK
            End Function)
        ' The dialog title shows the booking's mobile number with its space removed.
        Assert.Equal(New String() {"Quick Text to 077001"}, seen)
        Dim log = Query("SELECT i.ItemId, i.Subject, i.Icon, d.Data FROM LogItems i JOIN LogData d ON d.LogDataId = i.LogDataId").Rows(0)
        ' The log entry is filed against the operative with icon 4, and its data is the message
        ' followed by a CRLF and the mobile number.
        Assert.Equal({"CA1", "Mobile Text sent", 4, "Start 8am" & vbCrLf & "07700 1"}, log.ItemArray)

        Click(Member(Of ToolStripMenuItem)(bookings, "ShowSelectedOperativesFormToolStripMenuItem"))
        ' The contact window is titled from the booking's operative name, but its details come
        ' from the CA1 contact record.
        Dim contact = Application.OpenForms.OfType(Of RSHost.ContactWindow).Single()
        Assert.Equal("Contact: Op CA1", contact.Text)
        Assert.Contains(contact.Details.Items.Cast(Of ListViewItem), Function(i) i.Text = "DisplayName" AndAlso i.SubItems(1).Text = "Dan Hughes")
    End Sub

    <Fact>
    Public Sub ClosingWithChanges_AsksThenStaysOnCancel_DropsOnNo_SavesOnYes()
        Open()
        Dataset().Tables("Contracts2").Rows.Find("C1")("PurchaseRef") = "PO-1"
        ' Cancel at the save prompt keeps the window open with the change still pending.
        Assert.Equal(New String() {"Do you want to save changes ?"}, CloseDialogs(Sub() main.Close(), Function(f) DialogResult.Cancel))
        Assert.False(main.IsDisposed)
        ' No closes the window, clears the active document and discards the change in the
        ' database.
        CloseDialogs(Sub() main.Close(), Function(f) DialogResult.No)
        Assert.True(main.IsDisposed)
        Assert.Null(SoldeTec.Application.ActiveDocument)
        Assert.True(IsDBNull(Query("SELECT PurchaseRef FROM Contracts2 WHERE ContractId = 'C1'").Rows(0)(0)))
        Open()
        Dataset().Tables("Contracts2").Rows.Find("C1")("PurchaseRef") = "PO-2"
        ' Yes closes the window and writes the pending change before closing.
        CloseDialogs(Sub() main.Close(), Function(f) DialogResult.Yes)
        Assert.True(main.IsDisposed)
        Assert.Equal("PO-2", Query("SELECT PurchaseRef FROM Contracts2 WHERE ContractId = 'C1'").Rows(0)(0))
    End Sub
End Class
