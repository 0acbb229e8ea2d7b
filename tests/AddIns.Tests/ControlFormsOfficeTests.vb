Imports System.Reflection
Imports ControlForms
Imports Crownwood.DotNetMagic.Controls

''' <summary>
''' ControlForms' timesheets, letters and sheets, read from the Word and Excel stand-ins' documents.
''' </summary>
Public Class ControlFormsOfficeTests
    Implements IDisposable

    Private Const AccountsTemplate As String = "C:\Program Files (x86)\EVRORO\RSAddIns2\controlexcel.xls"
    ''' <summary>
    ''' (7 - day) Mod 7: on a Wednesday (3) that is 4, the coming Sunday. On a Sunday it is 7 Mod 7
    ''' = 0, today.
    ''' </summary>
    Private ReadOnly Sunday As Date = Date.Today.AddDays((7 - CInt(Date.Today.DayOfWeek)) Mod 7)
    ''' <summary>
    ''' Taken when each test instance is built, so NewDocuments and NewSheet see only what this test
    ''' opened.
    ''' </summary>
    Private ReadOnly documentsBefore As Integer = Word2000.Application.OpenedDocuments.Count
    Private ReadOnly workbooksBefore As Integer = Excel.Application.OpenedWorkbooks.Count
    Private main As ControlMain

    ''' <summary>
    ''' xUnit builds a new instance for each test. Every test therefore starts from a reset database
    ''' with these two users, the client contact CL1, the candidate CA1 and three contracts. C2 ends
    ''' on Sunday, and C3 belongs to the other user.
    ''' </summary>
    Public Sub New()
        TestHost.ResetDatabase()
        Exec("INSERT INTO Users (UserId, Username, ShortUser) VALUES ('U1', 'Admin', 'ADM'), ('U2', 'Ann', 'ANN')")
        Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, Company, WorkTel, Fax, Email, Address1, Address2, City, HomeTel) VALUES " &
             "('CL1', 1, 'Helen Brooks', 'Northgate', '0113 100', '', 'helen@example.org', '', '', '', ''), " &
             "('CA1', 2, 'Dan Hughes', '', '', '', '', '8 Elm Grove', '', 'Leeds', '0113 900')")
        Contract("C1", "Admin", "Northgate", "Cover", Nothing)
        Contract("C2", "Admin", "Acme", "Fitters", Sunday)
        Contract("C3", "Ann", "Riverside", "Groundworks", Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Any dialog raised while the main form closes is answered No.
        If main IsNot Nothing AndAlso Not main.IsDisposed Then CloseDialogs(Sub() main.Close(), Function(f) DialogResult.No)
        ' ToList is taken first, because disposing the document windows changes
        ' Application.OpenForms during the loop.
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text.EndsWith(" - Word") OrElse x.Text.EndsWith(" - Excel")).ToList()
            f.Dispose()
        Next
    End Sub

    Private Shared Sub Contract(id As String, user As String, company As String, description As String, endDate As Object)
        ' Nothing becomes a NULL EndDate, which is how C1 and C3 have no end.
        Exec("INSERT INTO Contracts2 (ContractId, ClientId, DisplayName, CompanyName, Description, Username, PurchaseRef, ReportTo, SiteName, EndDate) " &
             "VALUES (@p0, 'CL1', 'Helen Brooks', @p1, @p2, @p3, 'PO-1', 'Head', 'Main', @p4)", id, company, description, user, If(endDate, DBNull.Value))
    End Sub

    ''' <summary>A booking of CA1 this week; days ticks Mon to Sun ("1" = ticked).</summary>
    Private Sub Booking(id As String, contract As String, name As String, Optional days As String = "1111100", Optional startDate As Object = Nothing, Optional endDate As Object = Nothing)
        ' The eight fixed parameters come first, then one Boolean for each character of days. For
        ' example, "1011111" makes @p8 (Mon) True and @p9 (Tue) False. Hours and rates are fixed:
        ' 7.5 hours of work, 30 basic hours, 9.50 pay and 14.25 charge.
        Exec("INSERT INTO OperativesTime (Id, ContractId, OperativeId, OperativeName, JobTitle, SiteName, TimeSheetNo, PayrollNo, WeekEnding, StartDate, EndDate, " &
             "Mon, Tue, Wed, Thu, Fri, Sat, Sun, HoursOfWork, BasicHours, OT1Hours, OT2Hours, OT3Hours, BasicPay, BasicCharge, OT1Pay, OT2Pay, OT3Pay, OT1Charge, OT2Charge, OT3Charge) " &
             "VALUES (@p0, @p1, 'CA1', @p2, 'Joiner', 'Main', @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, 7.5, 30, 0, 0, 0, 9.5, 14.25, 0, 0, 0, 0, 0, 0)",
             {id, contract, name, "TS" & id, "PR" & id, Sunday, If(startDate, DBNull.Value), If(endDate, DBNull.Value)}.Concat(days.Select(Function(c) CObj(c = "1"c))).ToArray())
    End Sub

    ''' <summary>Starts the host on the test database and ControlForms as RSHost.exe does.</summary>
    Private Function Open() As ControlMain
        TestHost.Start(NewSettings())
        ' DoEvents lets the messages queued while the add-in loads run before the test reads its
        ' forms.
        main = DirectCast(RSHost.Host.StartAddIn("ControlForms", Nothing), ControlMain)
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>A private or Friend field or property of one of the add-in's forms.</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = target.GetType().GetProperty(name, flags)
        ' The property is tried first, then the field, public or not. A name that is neither makes
        ' GetField return Nothing, so the call throws and the test fails.
        Return DirectCast(If(p IsNot Nothing, p.GetValue(target), target.GetType().GetField(name, flags).GetValue(target)), T)
    End Function

    Private Shared Function Handle(target As Object, name As String, ParamArray args() As Object) As Object
        ' Calls a non-public instance method, usually an event handler, with the given arguments.
        ' Exceptions reach the test wrapped in a TargetInvocationException.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    Private Shared Sub Choose(menu As ContextMenu, template As String)
        ' Menu items are named after template files, so the template's file name picks the item.
        menu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = template).PerformClick()
    End Sub

    ''' <summary>The bookings tab of a contract, opened as a double-click in the contracts tree does.</summary>
    Private Function OpenTab(contractId As String) As ListOperatives
        ' Raising ContractClicked through the main form's own controller opens the bookings tab.
        ' The tab is found by its Text (the contract id), and its Tag holds the ListOperatives
        ' form.
        Member(Of CFController)(main, "Controller").ContractClicked(contractId)
        Application.DoEvents()
        Return DirectCast(Member(Of TabGroupLeaf)(main, "leaf2").TabPages.Cast(Of TabPage).Single(Function(p) p.Text = contractId).Tag, ListOperatives)
    End Function

    Private Function NewDocuments() As List(Of String)
        Return Word2000.Application.OpenedDocuments.Skip(documentsBefore).Select(Function(d) d.Text).ToList()
    End Function

    Private Function NewSheet() As Excel.Worksheet
        Return Excel.Application.OpenedWorkbooks.Skip(workbooksBefore).Last().Worksheets(1)
    End Function

    Private Shared Function Cell(sheet As Excel.Worksheet, address As String) As String
        Return sheet.Range(address).Formula.ToString
    End Function

    <Fact>
    Public Sub ReportsMenuPrintsTheTimesheetOfEachOfTheUsersContractsWithBookings()
        ' B1 ticks every day but Tuesday, which is why only Tue is struck out below. B9 belongs to
        ' the other user's contract C3, so exactly one timesheet is printed.
        Booking("B1", "C1", "Ann Lee", "1011111")
        Booking("B9", "C3", "Riverside Man")
        Open()
        Choose(Member(Of ContextMenu)(main, "ContextMenu2"), "Timesheet.doc")

        Dim text = NewDocuments().Single()
        Assert.Contains("Client: Northgate" & vbLf & "Job: Cover" & vbLf & "Contact: Helen Brooks" & vbLf & "Order No: PO-1", text)
        Assert.Contains("Tel: 0113 100  Fax:  Email: helen@example.org" & vbLf & "Week ending: " & Sunday.ToString("ddd dd MMM yyyy"), text)
        Assert.Contains("Operative: Ann Lee  Job title: Joiner  Payroll No: PRB1", text)
        ' Ticked days are blanked, unticked ones struck out.
        Assert.Contains("Mon  Tue XXXX  Wed  Thu  Fri  Sat  Sun" & vbLf & "Basic hours: 30.00", text)
        Assert.Contains("Charge: 14.25", text)
        ' "«" marks a merge field left unfilled in the document.
        Assert.DoesNotContain("«", text)
    End Sub

    <Fact>
    Public Sub ReportsMenuOpensATemplateWithoutFieldsOncePerContract_AndAMissingTemplateStopsThePrint()
        Booking("B1", "C1", "Ann Lee")
        Open()
        Choose(Member(Of ContextMenu)(main, "ContextMenu2"), "Timesheet.xls")
        Assert.Single(NewDocuments())
        ' A missing template makes Print return False and show this one message.
        Assert.Equal({"Template file not found"}, CloseDialogs(Sub() Assert.False(New PrintForm().Print("C1", Sunday, "Missing.doc"))))
    End Sub

    <Fact>
    Public Sub BookingsTabPrintsOneTimesheetPerThreeBookingsAndShowsMoneyTruncated()
        ' Four bookings at three per timesheet make two documents: Op 1 to Op 3, then Op 4 with
        ' two blank blocks.
        For i = 1 To 4
            Booking("B" & i, "C1", "Op " & i)
        Next
        Open()
        Dim tab = OpenTab("C1")
        Dim bookings = Member(Of DataSet)(tab, "dsData").Tables("OperativesTime")
        ' 12.3456 must print as 12.34, which is truncated where rounding would give 12.35. The
        ' whole 12 prints with no decimals.
        bookings.Rows.Find("B1")("BasicCharge") = 12.3456D
        bookings.Rows.Find("B2")("BasicCharge") = 12D
        Choose(Member(Of ContextMenu)(tab, "ContextMenu2"), "Timesheet.doc")

        Dim docs = NewDocuments()
        Assert.Equal(2, docs.Count)
        Assert.Contains("Operative: Op 1", docs(0))
        Assert.Contains("Charge: 12.34" & vbLf, docs(0))
        Assert.Contains("Charge: 12" & vbLf, docs(0))
        Assert.Contains("Operative: Op 3", docs(0))
        ' The second copy takes the fourth booking; the blocks left over lose their fields.
        Assert.Contains("Operative: Op 4  Job title: Joiner", docs(1))
        Assert.Contains("Operative:  Job title:  Payroll No:" & vbLf & "Mon  Tue  Wed", docs(1))
        Assert.DoesNotContain("«", docs(1))
    End Sub

    <Fact>
    Public Sub RatesSetOnTheBookingsTabPrintWithTwoDecimals()
        Booking("B1", "C1", "Op 1")
        Open()
        Dim tab = OpenTab("C1")
        ' The selected row is the booking the rate dialog applies to. The dialog's private boxes
        ' are filled directly, and its rounding to two places is why 16.5 prints as 16.50.
        Member(Of DataGridView)(tab, "DataGridView1").Rows(0).Selected = True
        CloseDialogs(Sub() Member(Of ToolStripMenuItem)(tab, "BasicRateToolStripMenuItem").PerformClick(),
                     Function(f)
                         Member(Of NumericUpDown)(f, "payBox").Value = 11D
                         Member(Of NumericUpDown)(f, "chargeBox").Value = 16.5D
                         Return DialogResult.OK
                     End Function)
        ' No dialog may appear while printing.
        Assert.Empty(CloseDialogs(Sub() Choose(Member(Of ContextMenu)(tab, "ContextMenu2"), "Timesheet.doc")))
        Assert.Contains("Charge: 16.50" & vbLf, NewDocuments().Single())
    End Sub

    <Fact>
    Public Sub DroppedLetterIsFilledFromTheSelectedBooking()
        Booking("B1", "C1", "Ann Lee")
        ' From Sunday-6 to Sunday+14 is 20 days, which Duration reports as "2 weeks", counting
        ' whole weeks only.
        Booking("B2", "C1", "Dan Hughes", startDate:=Sunday.AddDays(-6), endDate:=Sunday.AddDays(14))
        Open()
        Dim tab = OpenTab("C1")
        Dim grid = Member(Of DataGridView)(tab, "DataGridView1")
        grid.ClearSelection()
        ' Only the second row (B2) is selected, so the letter must be filled from that booking
        ' rather than the first.
        grid.Rows(1).Selected = True
        Dim data As New DataObject()
        ' The comma-separated text is the format the grid's drop handler reads. The handler is
        ' called directly with a built DragEventArgs.
        data.SetData(DataFormats.CommaSeparatedValue, "23,Letters\Assignment Letter.doc")
        Handle(tab, "DataGridView1_DragDrop", grid, New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.All))

        Dim text = NewDocuments().Single()
        Assert.Contains("To: Dan Hughes" & vbLf & "8 Elm Grove" & vbLf & "Leeds" & vbLf, text)
        Assert.Contains("Dear Dan Hughes,", text)
        Assert.Contains("with Northgate (Educational Establishment)", text)
        Assert.Contains("Role: Joiner" & vbLf & "Location: Main" & vbLf & "Report to: Head (client contact: Helen Brooks)", text)
        ' 20 days: whole weeks only.
        Assert.Contains("Start date: " & Sunday.AddDays(-6).ToString("dd MMM yyyy") & vbLf & "Duration: 2 weeks" & vbLf & "Hours: 7.50", text)
        Assert.Equal({"5 days", "1 weeks", "4 weeks"}, {5, 7, 28}.Select(Function(d) CStr(Handle(tab, "Duration", d))))
    End Sub

    <Fact>
    Public Sub BookingsTabFillsTheExcelTimesheetAndTheStaffChargeSheet()
        Booking("B1", "C1", "Ann Lee")
        Booking("B2", "C1", "Dan Hughes")
        Open()
        Dim tab = OpenTab("C1")
        Choose(Member(Of ContextMenu)(tab, "ContextMenu1"), "Timesheet.xls")

        Dim sheet = NewSheet()
        Assert.Equal({"Northgate", "Helen Brooks", "0113 100", "helen@example.org", "Cover"}, {"B5", "B6", "B7", "B8", "B9"}.Select(Function(a) Cell(sheet, a)))
        ' Two bookings fill rows 13 and 14, row 15 is left blank, and row 16 holds the totals.
        Assert.Equal({"Ann Lee", "Dan Hughes", "", "Totals"}, {"B13", "B14", "B15", "B16"}.Select(Function(a) Cell(sheet, a)))
        Assert.Equal({"=SUM(C13:C14)", "=SUM(N13:N14)"}, {"C16", "N16"}.Select(Function(a) Cell(sheet, a)))
        Assert.Equal("=SUM(J14:M14)", Cell(sheet, "N14"))

        Choose(Member(Of ContextMenu)(tab, "ContextMenu1"), "Total Staff Timesheet.xls")
        sheet = NewSheet()
        ' On the staff sheet, Q13 is K13*N13, T13 totals Q to S, and the totals row sums rows 13
        ' and 14.
        Assert.Equal({"Company", "Northgate", "Ann Lee", "PRB1", "14.25", "=K13*N13", "=SUM(Q13:S13)"},
                     {"A5", "C5", "B13", "C13", "N13", "Q13", "T13"}.Select(Function(a) Cell(sheet, a)))
        Assert.Equal({"Totals", "=SUM(D13:D14)", "=SUM(T13:T14)", "", "Signed:", "Date:"},
                     {"B16", "D16", "T16", "N16", "B20", "B23"}.Select(Function(a) Cell(sheet, a)))
        Assert.Equal("£#0.00", sheet.Range("P40").NumberFormat)
    End Sub

    <Fact>
    Public Sub ExcelAccountsListsTheWeeksBookingsOfTheUsersRunningContracts()
        ' C4 ends the day after Sunday, so it still runs. C2 ends on Sunday and its booking B3 is
        ' left out. C3 belongs to the other user.
        Contract("C4", "Admin", "Brookside", "Depot", Sunday.AddDays(1))
        Booking("B1", "C1", "Ann Lee")
        Booking("B2", "C1", "Dan Hughes")
        Booking("B3", "C2", "Ends Sunday")
        Booking("B4", "C4", "Bo Ray")
        Booking("B9", "C3", "Riverside Man")
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' The template is removed first, so the first click must report that it is missing.
        File.Delete(AccountsTemplate)
        Open()
        Dim click = Sub() Member(Of ToolStripMenuItem)(main, "ToolStripMenuItem2").PerformClick()
        Assert.Equal({"The required Excel template file was not found"}, CloseDialogs(click))

        ' The host's install folder: File.Exists takes the Windows path as a file of the working
        ' directory (moved there, since MONO_IOMAP turns the name into folders when a file is written).
        Dim placeholder = Path.GetTempFileName()
        ' Any file at the template path satisfies the existence check. An empty temp file is
        ' enough for the second click to build the sheet.
        File.Move(placeholder, AccountsTemplate)
        click()
        Dim sheet = NewSheet()
        Assert.Equal("Week Ending " & Sunday.ToLongDateString, sheet.Name)
        ' Each contract gets a "Company - Description [Site: Main]" heading followed by its
        ' bookings. Brookside comes before Northgate here.
        Assert.Equal({"W/E " & Sunday.ToShortDateString, "Brookside - Depot    [Site:  Main]", "", "Bo Ray", "TSB4", "PRB4", "9.50", "30.00", "14.25", "", "Northgate - Cover    [Site:  Main]", "Ann Lee", "Dan Hughes", ""},
                     {"A1", "A5", "A6", "A7", "B7", "C7", "D7", "E7", "L7", "A8", "A9", "A11", "A12", "A13"}.Select(Function(a) Cell(sheet, a)))
    End Sub

    <Fact>
    Public Sub CurrentOperativesExcelListsTheWeeksOperatives()
        Booking("B1", "C1", "Ann Lee")
        Booking("B9", "C3", "Riverside Man")
        Open()
        ' Opens the Current Operatives tab, which is then found by title in the main form's tab
        ' group.
        Member(Of ToolStripButton)(main, "ToolStripButton4").PerformClick()
        Application.DoEvents()
        Dim page = Member(Of TabGroupLeaf)(main, "leaf2").TabPages.Cast(Of TabPage).Single(Function(p) p.Title = "Current Operatives")
        ' Mono's PerformClick raises no ItemClicked, the event this toolbar handles.
        Handle(page.Tag, "ToolStrip1_ItemClicked", Nothing, New ToolStripItemClickedEventArgs(Member(Of ToolStripButton)(page.Tag, "ToolStripButton1")))

        Dim sheet = NewSheet()
        Assert.Equal("Operatives Summary", sheet.Name)
        ' K4 is a bold column heading; row 6 holds the week's one booking of this user's
        ' contracts.
        Assert.True(sheet.Range("K4").Font.Bold)
        Assert.Equal({"W/E " & Sunday.ToShortDateString, "Name", "Ann Lee", "Joiner", "PRB1", "TSB1", "0113 900", "7.50", "9.50", "14.25", "Northgate", ""},
                     {"B2", "B4", "B6", "C6", "D6", "E6", "G6", "H6", "I6", "J6", "K6", "B7"}.Select(Function(a) Cell(sheet, a)))
    End Sub
End Class
