''' <summary>
''' A per-user dashboard form that counts a consultant's open and ending contracts, candidates,
''' interviews and notes for a chosen period, and lets the user drill into the matching rows and
''' open a contract or interview from them. On load, Setup fills ViewsList with seven periods (four
''' quarters, Last Month, Last Week, This Week). The two tile buttons step viewIndex through that
''' list and copy the chosen period into startDate and endDate, from which ShowData and the drill
''' queries build their date bounds. The panel click handlers share DataGridView1, BindingSource1
''' and currentPanelTag, and the grid's double-click reads currentPanelTag to decide which key
''' column to read and which editor to open. Managers can switch currentUser through ComboBox1, and
''' every query then filters by that user.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Late-bound data object from the application factory, created on the first interview
    ''' double-click and reused afterwards; dsData is the dataset it returns, into which interview
    ''' rows are merged.
    ''' </summary>
    Dim Datasource As Object
    Dim dsData As DataSet
    Private startDate As Date
    Private endDate As Date
    Private startDateString As String
    Private endDateString As String
    ''' <summary>
    ''' Contracts whose EndDate equals this placeholder date are treated as open ended by
    ''' OpenAssignments and by the Panel10 drill query.
    ''' </summary>
    Dim nullDateString As String = "2000-01-01"
    Dim dateString As String = Date.Today.ToString("yyyy-MM-dd")
    Private ViewsList As New List(Of ViewDates)
    Private viewIndex As Integer ' index to records in List
    ''' <summary>
    ''' The user every count and drill query filters on; it starts as the login name and changes
    ''' only when a manager picks another name in ComboBox1.
    ''' </summary>
    Private currentUser As String = String.Empty
    Private shortUser As String
    ''' <summary>
    ''' Set True only after Setup and SetupGrid finish in Form1_Load, so RefreshData runs no queries
    ''' before the form has a period to show.
    ''' </summary>
    Private isSetup As Boolean = False
    Private currentYear As Integer
    Private currentMonth As Integer
    Private lastYear As Integer
    Private viewsDate As Date = Date.Now ' the day Setup builds the quarters and Last Month from (tests set others)
    Private GrossProfitCalc As New GPEstimate
    ''' <summary>
    ''' Tag of the panel whose drill grid is showing; -1 matches no case in
    ''' DataGridView1_DoubleClick, so a double-click does nothing until a drill panel has been
    ''' clicked.
    ''' </summary>
    Private currentPanelTag As Integer = -1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Label2.Text = SoldeTec.Application.LoginName
        currentUser = SoldeTec.Application.LoginName

        shortUser = SoldeTec.Application.ShortUser
        ' Only managers get the user list; for anyone else ComboBox1 stays empty and currentUser
        ' stays the login name.
        If SoldeTec.Application.Settings.IsManager Then
            Dim dv As New DataView(SoldeTec.Application.CustomTables.tables.Item("Users"))
            dv.Sort = "Username ASC"

            For Each drv As DataRowView In dv
                ' A null Suspended value counts as active, so only rows whose Suspended is true
                ' are left out of the list.
                If drv.Row.IsNull("Suspended") Then
                ElseIf drv("Suspended") Then
                Else
                    ComboBox1.Items.Add(drv("Username").ToString)
                End If
            Next
            dv.Dispose()
        End If
        ' Setup must run before the form is shown, because Form1_Shown reads ViewsList(viewIndex)
        ' through TileBarItem1's click.
        Setup()
        SetupGrid()
        isSetup = True
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The simulated forward click loads the first period: viewIndex already points at the last
        ' entry (This Week), so the bounds check leaves it there and ShowData runs for this week.
        TileBarItem1.PerformItemClick()
    End Sub

    Private Sub SetupGrid()
        With DataGridView1
            .AllowUserToAddRows = False

            .ReadOnly = True

            .EnableHeadersVisualStyles = False
            .BackgroundColor = Color.White
            .BorderStyle = BorderStyle.None
            .ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(239, 239, 239)
            .ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.ControlText
            .DefaultCellStyle.SelectionForeColor = Color.DimGray
            .DefaultCellStyle.SelectionBackColor = Color.FromArgb(153, 204, 255)

            .DefaultCellStyle.ForeColor = SystemColors.GrayText

            .RowHeadersVisible = False
            .GridColor = Color.LightGray
            ' Full-row selection is what lets DataGridView1_DoubleClick take the clicked record
            ' from SelectedRows(0).
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .RowsDefaultCellStyle.BackColor = Color.White


        End With
    End Sub

    ''' <summary>
    ''' Picks four consecutive quarters, oldest first, from the month of viewsDate. For example,
    ''' month 7 gives lastYear's Q3 and Q4, then currentYear's Q1 and Q2. The three fixed periods
    ''' follow, so the list always holds seven entries.
    ''' </summary>
    Private Sub Setup()
        currentYear = viewsDate.Year
        currentMonth = viewsDate.Month
        lastYear = currentYear - 1
        Dim dates As ViewDates
        ' The cases are tested in order, so Is < 6 catches only months 3 to 5 and Is < 8 only
        ' months 6 and 7.
        Select Case currentMonth
            Case Is < 3 ' Jan, Feb

                ' Last year is Q1 to Q4
                dates = New ViewDates("Q1-" & lastYear.ToString, New Date(lastYear, 1, 1), New Date(lastYear, 3, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q2-" & lastYear.ToString, New Date(lastYear, 4, 1), New Date(lastYear, 6, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q3-" & lastYear.ToString, New Date(lastYear, 7, 1), New Date(lastYear, 9, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q4-" & lastYear.ToString, New Date(lastYear, 10, 1), New Date(lastYear, 12, 31))
                ViewsList.Add(dates)

            Case Is < 6 ' Mar, Apr, May
                ' Current year is Q1
                ' Last year Q2 to Q4
                dates = New ViewDates("Q2-" & lastYear.ToString, New Date(lastYear, 4, 1), New Date(lastYear, 6, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q3-" & lastYear.ToString, New Date(lastYear, 7, 1), New Date(lastYear, 9, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q4-" & lastYear.ToString, New Date(lastYear, 10, 1), New Date(lastYear, 12, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q1-" & currentYear.ToString, New Date(currentYear, 1, 1), New Date(currentYear, 3, 31))
                ViewsList.Add(dates)
            Case Is < 8 ' Jun, Jul
                ' Current year is Q1, Q2
                ' Last year Q3 to Q4
                dates = New ViewDates("Q3-" & lastYear.ToString, New Date(lastYear, 7, 1), New Date(lastYear, 9, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q4-" & lastYear.ToString, New Date(lastYear, 10, 1), New Date(lastYear, 12, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q1-" & currentYear.ToString, New Date(currentYear, 1, 1), New Date(currentYear, 3, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q2-" & currentYear.ToString, New Date(currentYear, 4, 1), New Date(currentYear, 6, 30))
                ViewsList.Add(dates)
            Case Else ' Aug to Dec
                ' Last year Q4
                ' Rest of current year Q1 to Q3
                dates = New ViewDates("Q4-" & lastYear.ToString, New Date(lastYear, 10, 1), New Date(lastYear, 12, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q1-" & currentYear.ToString, New Date(currentYear, 1, 1), New Date(currentYear, 3, 31))
                ViewsList.Add(dates)
                dates = New ViewDates("Q2-" & currentYear.ToString, New Date(currentYear, 4, 1), New Date(currentYear, 6, 30))
                ViewsList.Add(dates)
                dates = New ViewDates("Q3-" & currentYear.ToString, New Date(currentYear, 7, 1), New Date(currentYear, 9, 30))
                ViewsList.Add(dates)
        End Select
        AddLastMonth()
        AddLastWeek()
        AddThisWeek()
        ' Starting at the last index makes This Week the default period; TileBarItem2 steps back
        ' toward the oldest quarter at index 0.
        viewIndex = ViewsList.Count - 1
    End Sub

    Private Sub AddLastMonth()
        Dim dates As ViewDates
        ' January has no earlier month in the same year, so December of lastYear is used;
        ' currentMonth - 1 would be 0 and New Date would throw.
        If currentMonth = 1 Then 'special case
            dates = New ViewDates("Last Month", New Date(lastYear, 12, 1), New Date(lastYear, 12, 31))
            ViewsList.Add(dates)
        Else
            ' Example: currentMonth 3 gives the first of month 2 through
            ' Date.DaysInMonth(currentYear, 2), which is 28 or 29 depending on the year.
            dates = New ViewDates("Last Month", New Date(currentYear, currentMonth - 1, 1), New Date(currentYear, currentMonth - 1, Date.DaysInMonth(currentYear, currentMonth - 1)))
            ViewsList.Add(dates)
        End If

    End Sub
    Private Sub AddLastWeek()
        ' Steps back to Monday: DayOfWeek counts Sunday as 0, so (DayOfWeek + 6) Mod 7 is the
        ' number of days since Monday. Wednesday (3) gives 2 and Sunday (0) gives 6. Weeks run
        ' Monday to Sunday and are taken from Date.Today rather than viewsDate.
        startDate = Date.Today.AddDays(-((CInt(Date.Today.DayOfWeek) + 6) Mod 7))
        ' Seven days earlier gives last week's Monday, so endDate lands on that week's Sunday.
        startDate = startDate.AddDays(-7)
        endDate = startDate.AddDays(6)
        Dim dates As New ViewDates("Last Week", startDate, endDate)
        ViewsList.Add(dates)
    End Sub
    Private Sub AddThisWeek()
        ' Same Monday calculation as AddLastWeek. Both methods write the shared startDate and
        ' endDate fields, which the tile handlers overwrite from the chosen view before any query
        ' runs.
        startDate = Date.Today.AddDays(-((CInt(Date.Today.DayOfWeek) + 6) Mod 7))

        endDate = startDate.AddDays(6)
        Dim dates As New ViewDates("This Week", startDate, endDate)
        ViewsList.Add(dates)
    End Sub

    Private Sub TileBarItem1_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TileBarItem1.ItemClick
        Try
            ' Moves one period newer and stops at This Week, so clicking at the end just reloads
            ' the same period.
            If viewIndex < ViewsList.Count - 1 Then
                viewIndex += 1
            End If
            Dim view As ViewDates = ViewsList(viewIndex)
            Label21.Text = view.Period
            startDate = view.StartDate
            endDate = view.EndDate


            ' The counts are refreshed first, then the drill grid is unbound because its rows
            ' belonged to the previous period or user.
            ShowData()
            DataGridView1.DataSource = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub TileBarItem2_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TileBarItem2.ItemClick
        ' Moves one period older and stops at the oldest quarter at index 0.
        If viewIndex > 0 Then
            viewIndex -= 1
        End If
        Dim view As ViewDates = ViewsList(viewIndex)
        Label21.Text = view.Period
        startDate = view.StartDate
        endDate = view.EndDate

        ShowData()
        DataGridView1.DataSource = Nothing
    End Sub

    Private Sub TileBarItem3_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TileBarItem3.ItemClick
        ' Re-runs the counts for the current period and user without changing viewIndex.
        ShowData()
    End Sub

    Private Sub TileBarItem4_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles TileBarItem4.ItemClick
        ' Opening the drop-down at once lets a manager pick a user in one step; for other users
        ' the list is empty.
        ComboBox1.Visible = True
        ComboBox1.DroppedDown = True
    End Sub
    Public Sub ShowData()
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Widens the period to whole days: the start string begins at midnight and the end
            ' string stops at 23:59:59 on endDate, so times on the last day are included. These
            ' strings are placed as text literals in the SQL of the count and drill queries.
            startDateString = startDate.ToString("yyyy-MM-ddT00:00:00")
            endDateString = endDate.ToString("yyyy-MM-ddT23:59:59")
            ' Each count is a separate GetCount round trip; if one throws, the labels after it
            ' keep their old values and the error is shown.
            Label3.Text = OpenAssignments().ToString  ' Open ended assignments
            Label6.Text = MyCandidates().ToString  ' My candidates
            Label9.Text = Interviews().ToString    ' Interviews
            Label23.Text = EndingAssignments().ToString ' Placements due to finish
            Label7.Text = NotesCount().ToString   ' Notes activity
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
            ' The status line is updated in Finally, so it reports a refresh time even when a
            ' count failed.
            SoldeTec.Application.ShowStatus(Me, "MyDashboard refreshed " & Date.Now.ToString("HH:mm"))
        End Try
    End Sub
    Public Sub RefreshData()
        ' Lets outside callers ask for a refresh without querying before Form1_Load has built the
        ' periods.
        If isSetup Then
            ShowData()
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not String.IsNullOrEmpty(ComboBox1.Text) Then
            currentUser = ComboBox1.Text
            Label2.Text = currentUser
            ' Takes the first Users row whose Username equals the chosen name. First throws if
            ' none matches, but the names in ComboBox1 come from the same table.
            shortUser = CType(SoldeTec.Application.CustomTables.tables.item("Users"), DataTable).Select.First(Function(p) p("Username") = currentUser)("ShortUser")
            ' Hides the list again, so it shows only after TileBarItem4 is clicked.
            ComboBox1.Visible = False
            ShowData()

        End If
    End Sub

    Private Function SqlText(value As String) As String
        ' Doubles single quotes so the value stays inside its SQL string literal, e.g. it's
        ' becomes it''s; Nothing becomes an empty string.
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    Private Function OpenAssignments() As Integer
        ' Counts contracts already started by the end of the period whose EndDate is still the
        ' placeholder, so the period's start plays no part.
        Dim q = String.Format("Select count(*) from Contracts2 where Username='{0}' AND StartDate <='{1}' AND EndDate = '{2}'", SqlText(currentUser), endDateString, nullDateString)
        Return SoldeTec.Application.DataService.DataProperties.GetCount(q)
    End Function
    Private Function MyCandidates() As Integer
        ' Counts Contacts rows with Descriptor 2 for the user; this count ignores the period.
        Dim q = String.Format("Select count(*) from Contacts where Descriptor=2 AND Username='{0}'", SqlText(currentUser))
        Return SoldeTec.Application.DataService.DataProperties.GetCount(q)
    End Function
    Private Function Interviews() As Integer
        ' Both bounds are inclusive, using the whole-day range built in ShowData.
        Dim q = String.Format("Select Count (*) From Interviews Where InterviewDate >='{0}' AND InterviewDate <= '{1}' AND Username='{2}'", startDateString, endDateString, SqlText(currentUser))
        Return SoldeTec.Application.DataService.DataProperties.GetCount(q)
    End Function
    Private Function NotesCount() As Integer
        ' Counts Journal rows with event 58 in the period, using the same inclusive bounds as
        ' Interviews.
        Dim q = String.Format("Select Count (*) From Journal Where event=58 AND EventDate >='{0}' AND EventDate <= '{1}' AND Username='{2}'", startDateString, endDateString, SqlText(currentUser))
        Return SoldeTec.Application.DataService.DataProperties.GetCount(q)
    End Function
    Private Function EndingAssignments() As Integer
        ' Contracts started by the period's end whose EndDate falls inside the period, both bounds
        ' inclusive.
        Dim q = String.Format("Select count(*) from Contracts2 where Username='{0}' AND startdate <= '{1}' AND enddate>= '{2}' AND endDate <= '{3}'", SqlText(currentUser), endDateString, startDateString, endDateString)
        Return SoldeTec.Application.DataService.DataProperties.GetCount(q)
    End Function
    ''' <summary>
    ''' Both radio buttons raise CheckedChanged when one is picked, so the Checked test makes only
    ''' the newly selected button act. Setting row 252 is keyed by the login name rather than
    ''' currentUser, so a manager viewing another user changes only their own setting.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then

            Dim q = String.Format("Delete From Settings Where Id=252 AND Username='{0}'", SqlText(SoldeTec.Application.LoginName))
            Try
                Cursor.Current = Cursors.WaitCursor
                SoldeTec.Application.DataService.Datasave.SQLNonQuery(q)
                SoldeTec.Application.DataService.Datasave.MenusUpdated()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then

            ' Adds a setting row 252 with StrValue1 'Dashboard' for the login user, under a new
            ' key from GetStringKey; RadioButton1 deletes the same rows.
            Dim q = String.Format("Insert Into Settings (SettingsId, Id,Username,StrValue1) Values ('{0}',252, '{1}','Dashboard')", SoldeTec.Application.Factory.GetStringKey, SqlText(SoldeTec.Application.LoginName))

            Try
                Cursor.Current = Cursors.WaitCursor
                SoldeTec.Application.DataService.Datasave.SQLNonQuery(q)
                SoldeTec.Application.DataService.Datasave.MenusUpdated()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Shared loader for the drill grids: it runs the query, binds the result through
    ''' BindingSource1 and returns the table so the caller can hide and format columns. It returns
    ''' Nothing when there are no rows or the query fails. Every caller checks for Nothing before
    ''' touching columns, since the grid then has none to format.
    ''' </summary>
    Private Function ShowDrillTable(query As String) As DataTable

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim dt As DataTable = SoldeTec.Application.DataService.DataServer.SQLQuery(query)
            BindingSource1.DataSource = dt

            ' An empty result hides the grid instead of showing bare headers.
            If dt.Rows.Count = 0 Then
                DataGridView1.DataSource = Nothing
                DataGridView1.Visible = False
                dt.Dispose()
                Return Nothing
            End If

            With DataGridView1
                .DataSource = Nothing ' unbinds first, so the columns follow the new table under Mono too
                .DataSource = BindingSource1
                .Visible = True
                .ClearSelection()

            End With

            Return dt
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return Nothing

    End Function

    Private Sub Panel10_Click(sender As Object, e As EventArgs) Handles Panel10.Click, Label3.Click, Label4.Click
        ' The panel's Tag goes into currentPanelTag, and its value must match a case in
        ' DataGridView1_DoubleClick (9 or 0 for contract rows, 6 for interview rows) for a
        ' double-click to open the row.
        currentPanelTag = CInt(Panel10.Tag)
        ' Same filter as OpenAssignments, so the rows listed match the count in Label3.
        Dim datq = String.Format("Select ContractId, Contacts.DisplayName as Operative, Contracts2.Username as Consultant, CompanyName as Company, Description as Position, CandidateProvider as Agency, StartDate 
                                FROM Contracts2 INNER JOIN Contacts ON Contracts2.OperativeId = Contacts.ContactId 
                                where Contracts2.Username='{0}' AND StartDate <='{1}' AND EndDate = '{2}' Order By StartDate", SqlText(currentUser), endDateString, nullDateString)
        Dim dt As DataTable = ShowDrillTable(datq)
        If dt Is Nothing Then Return
        With DataGridView1
            ' ContractId is hidden but stays in the bound table, where DataGridView1_DoubleClick
            ' reads it.
            .Columns("ContractId").Visible = False
            .ColumnHeadersDefaultCellStyle.BackColor = Color.Salmon
            .Columns("StartDate").DefaultCellStyle.Format = "dd MMM yyyy"

        End With
    End Sub

    Private Sub Panel14_Click(sender As Object, e As EventArgs) Handles Panel14.Click, Label23.Click, Label22.Click
        currentPanelTag = CInt(Panel14.Tag)
        ' Same filter as EndingAssignments, so the rows listed match the count in Label23.
        Dim datq = String.Format("Select ContractId, Contacts.DisplayName as Operative, Contracts2.Username as Consultant, CompanyName as Company, Description as Position, CandidateProvider as Agency, StartDate, EndDate 
                                    FROM Contracts2 INNER JOIN Contacts ON Contracts2.OperativeId = Contacts.ContactId 
                                    where Contracts2.Username='{0}' AND startdate <= '{1}' AND enddate>= '{2}' AND endDate <= '{3}' Order By StartDate", SqlText(currentUser), endDateString, startDateString, endDateString)
        Dim dt As DataTable = ShowDrillTable(datq)
        If dt Is Nothing Then Return
        With DataGridView1
            .Columns("ContractId").Visible = False
            .ColumnHeadersDefaultCellStyle.BackColor = Color.Salmon
            .Columns("StartDate").DefaultCellStyle.Format = "dd MMM yyyy"
            .Columns("EndDate").DefaultCellStyle.Format = "dd MMM yyyy"
        End With
    End Sub


    Private Sub Panel3_Click(sender As Object, e As EventArgs) Handles Panel3.Click, Label6.Click, Label5.Click
        ' Hides the drill grid and hands the candidate list to the factory; currentPanelTag keeps
        ' its previous value.
        DataGridView1.DataSource = Nothing
        DataGridView1.Visible = False

        SoldeTec.Application.Factory.ShowMyCandidates()

    End Sub

    Private Sub Panel9_Click(sender As Object, e As EventArgs) Handles Panel9.Click, Label7.Click, Label13.Click
        DataGridView1.DataSource = Nothing
        DataGridView1.Visible = False
        currentPanelTag = CInt(Panel9.Tag)

    End Sub
    Private Sub Panel7_Click(sender As Object, e As EventArgs) Handles Panel7.Click, Label9.Click, Label15.Click
        ' This handler has its own Try, so an error while formatting columns after ShowDrillTable
        ' is shown in a message box instead of escaping the click.
        Try

            currentPanelTag = CInt(Panel7.Tag)
            ' The bounds come straight from startDate and endDate rather than from ShowData's
            ' strings, giving the same whole-day range as Interviews. Rows are listed newest
            ' first, and the N prefix marks the user name as a Unicode literal.
            Dim datq = String.Format("Select InterviewId,Username as Consultant, Company, Job, ClientName, CandidateName, InterviewDate, IsFinalInterview  From Interviews Where InterviewDate >='{0}T00:00:00' AND InterviewDate <= '{1}T23:59:59' AND Username=N'{2}' Order By InterviewDate DESC", startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd"), SqlText(currentUser))
            Dim dt As DataTable = ShowDrillTable(datq)
            If dt Is Nothing Then Return
            With DataGridView1
                ' InterviewId is hidden but stays in the bound table for
                ' DataGridView1_DoubleClick.
                .Columns("InterviewId").Visible = False
                .ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(22, 135, 247)
                .Columns("InterviewDate").DefaultCellStyle.Format = "dd MMM yyyy HH:mm"
            End With
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ' click event handlers for tasks and candidate organiser not completed as not sure what format things will be displayed in (ie. functionalities include)
    Private Sub Panel4_Click(sender As Object, e As EventArgs) Handles Panel4.Click, Label11.Click, Label18.Click
        DataGridView1.Visible = False
        MessageBox.Show("Task data not available yet")
    End Sub

    Private Sub Panel5_Click(sender As Object, e As EventArgs) Handles Panel5.Click, Label12.Click, Label17.Click
        DataGridView1.Visible = False
        MessageBox.Show("Organiser data not available yet")
    End Sub

    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        Try

            ' With no row selected there is nothing to open; because selection is full-row,
            ' SelectedRows(0) is the clicked record.
            If DataGridView1.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            ' The grid row index is used directly as an index into BindingSource1, which the grid
            ' is bound to, so both refer to the same record.
            Dim row As Integer = DataGridView1.SelectedRows(0).Index
            Dim id As String

            Select Case currentPanelTag
                Case 9, 0
                    id = BindingSource1(row)("ContractId").ToString
                    ' Reloads the whole contract by its id, because the drill grid holds only a
                    ' few of its columns.
                    Dim q = String.Format("Select Contracts2.*, Contacts.DisplayName as Operative FROM Contracts2 INNER JOIN
                                                   Contacts ON Contracts2.OperativeId = Contacts.ContactId Where ContractId='{0}'", SqlText(id))
                    Dim dt As DataTable = SoldeTec.Application.DataService.DataServer.SQLQuery(q)
                    If dt.Rows.Count = 0 Then Exit Sub
                    Dim contractRow As DataRow = dt.Rows(0)
                    ' Null rates, hours and pay plan become 0 so the CDec and CInt conversions
                    ' below don't throw. StartDate and EndDate get no such default, so a null date
                    ' throws and ends in the message box.
                    If IsDBNull(contractRow("ChargeRate")) Then contractRow("ChargeRate") = 0.0
                    If IsDBNull(contractRow("PayRate")) Then contractRow("PayRate") = 0.0
                    If IsDBNull(contractRow("EstimatedValue")) Then contractRow("EstimatedValue") = 0.0
                    If IsDBNull(contractRow("StandardHours")) Then contractRow("StandardHours") = 0.0
                    If IsDBNull(contractRow("PayPlan")) Then contractRow("PayPlan") = 0
                    Dim contractDetails As New Assignment With {
                    .ContractId = id,
                    .Operative = contractRow("Operative").ToString,
                    .Company = contractRow("CompanyName").ToString,
                    .JobTitle = contractRow("Description").ToString,
                    .Location = contractRow("SiteReference").ToString,
                    .Team = contractRow("SiteName").ToString,
                    .HiringManager = contractRow("DisplayName").ToString,
                    .Agency = contractRow("CandidateProvider").ToString,
                    .UmbrellaCompany = contractRow("PAYE").ToString,
                    .StartDate = CDate(contractRow("StartDate")),
                    .EndDate = CDate(contractRow("EndDate")),
                    .ChargeRate = CDec(contractRow("ChargeRate")),
                    .PayRate = CDec(contractRow("PayRate")),
                    .MileageRate = CDec(contractRow("EstimatedValue")),
                    .HoursPerPayment = CDec(contractRow("StandardHours")),
                    .PayPlan = CInt(contractRow("PayPlan")),
                    .Notes = contractRow("Notes").ToString
                }
                    dt.Dispose()
                    Dim contractForm As New Contract3(contractDetails)
                    ' The contract dialog is modal and nothing is saved here; the form is disposed
                    ' once it closes.
                    contractForm.ShowDialog()
                    contractForm.Dispose()
                Case 6
                    ' The data object and its dataset are created only once and kept in fields, so
                    ' later interview double-clicks reuse them.
                    If Datasource Is Nothing Then
                        Datasource = SoldeTec.Application.Factory.GetDataObject
                        dsData = Datasource.GetDataset
                    End If
                    id = BindingSource1(row)("InterviewId").ToString
                    Dim q = String.Format("select * From Interviews Where InterviewId='{0}'", SqlText(id))
                    Dim dt As DataTable = SoldeTec.Application.DataService.DataServer.SQLQuery(q)
                    If dt.Rows.Count = 0 Then Exit Sub
                    ' Naming the table Interviews makes Merge put the row into the dataset's table
                    ' of that name, adding the table if it is missing.
                    dt.TableName = "Interviews"
                    dsData.Merge(dt)
                    ' AcceptChanges marks the merged row as unchanged, so only edits made in the
                    ' interview dialog show as changes.
                    dsData.Tables("Interviews").AcceptChanges()
                    Dim interviewForm = SoldeTec.Application.Factory.GetNewInterview(Datasource, id)
                    Dim res As DialogResult = interviewForm.ShowDialog()
                    ' Changes go through the data object's Save only when the dialog returns OK.
                    If res = DialogResult.OK Then
                        Datasource.Save()
                    End If

                    interviewForm.Dispose()
            End Select


        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
