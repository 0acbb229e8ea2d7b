' Builds a vacancy report table for a date range. SetDates, or the StartReport and EndReport
' setters, fix startDate and endDate. GetVacancyData then runs the placed query, the not-placed
' query or both, filtered on each vacancy's registration date, and leaves the raw rows in the
' shared dt field. PopulatePlaced and PopulateNotPlaced turn those rows into TaldalioVacancyObj
' records in ResultsList, and SetResultsInTable copies them into dtResults, which ResultsListing
' exposes. Errors are shown in message boxes and are not rethrown, so callers get no exception.
Imports System.Runtime.InteropServices
Imports SoldeTec.SBSXASLib


Public Class TaldalioReport
    ''' <summary>
    ''' Holds the latest raw query result. PopulatePlaced and PopulateNotPlaced read this field
    ''' instead of taking a parameter, so it must be assigned just before either is called.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' SetDates matches only the exact strings "Day", "Week" and "Month", case-sensitively. Any
    ''' other value leaves startDate and endDate unchanged, but the display strings are still
    ''' refreshed from them.
    ''' </summary>
    Private reportPeriod As String = "Month"
    Private _reportDate As DateTime = DateTime.Today
    ''' <summary>
    ''' Both dates stay at DateTime.MinValue until SetDates or the setters run. The queries would
    ''' then cover only the single day 0001-01-01.
    ''' </summary>
    Dim startDate, endDate As DateTime
    Dim startDateString, endDateString As String
    ''' <summary>
    ''' Collects placed records first and then not-placed records within one GetVacancyData call. It
    ''' is cleared at the start of GetVacancyData and again once SetResultsInTable has copied it.
    ''' </summary>
    Dim ResultsList As New List(Of TaldalioVacancyObj)
    ''' <summary>
    ''' GetVacancyData disposes this table but never sets it to Nothing. SetResultsInTable therefore
    ''' takes its Clear branch and keeps reusing the same table object after the first run.
    ''' </summary>
    Dim dtResults As DataTable
    Dim daysInMonth() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

    ''' <summary>
    ''' The constructor subscribes GetVacancyData to this event. Relaxed delegate conversion drops
    ''' the two string arguments, so raising it uses whatever startDate and endDate already hold.
    ''' </summary>
    Event PeriodSelected(ByVal StartDateString As String, ByVal EndDateString As String)
    ''' <summary>
    ''' {0} and {1} receive yyyy-MM-dd dates. The appended T00:00:00 and T23:59:59 make the range
    ''' cover the whole of both end days. The Not Exists clause drops any vacancy whose JobNumber
    ''' appears as a VacancyId in at least one placement row.
    ''' </summary>
    Dim GetVacsNotPlaced As String = "SELECT Vacancies.JobNumber, Vacancies.UserName, Vacancies.Location, Vacancies.JobStatus, Vacancies.Company, Vacancies.DisplayName,Vacancies.FullPart, Vacancies.EngagementType,
                                    Vacancies.RegDate, Vacancies.VacancyId, Vacancies.JobTitle, Vacancies.Status,  Vacancies.PaymentTerms,Vacancies.Fee, Vacancies.Discipline, Vacancies.PermanentJob 
                                    From Vacancies Where Vacancies.RegDate>= '{0}T00:00:00' AND Vacancies.RegDate <= '{1}T23:59:59' AND 
                                    Not Exists(select PlacementId from Placements where Vacancies.JobNumber=VacancyId)"

    ''' <summary>
    ''' The inner joins drop a placement with no matching Contacts row or no matching vacancy. A
    ''' vacancy with two placements yields two rows and so appears twice in the report. The date
    ''' filter applies to the vacancy's RegDate, not to DatePlaced.
    ''' </summary>
    Dim GetVacsPlaced As String = "SELECT Vacancies.JobNumber, Vacancies.UserName, Vacancies.Username2, Vacancies.JobStatus, Vacancies.Location, Vacancies.Company, Vacancies.DisplayName, Vacancies.RegDate, 
                                    Vacancies.JobTitle, Vacancies.Status, Vacancies.Fee, Vacancies.VacancySource, Vacancies.FullPart,Vacancies.EngagementType,
                                    Vacancies.PermanentJob, Placements.DisplayName AS CandidateName, Vacancies.Discipline, Placements.DatePlaced, Placements.StartDate, 
                                    Placements.BillableSalary, 
                                    Placements.InvoiceTotal, Placements.ContactId, Contacts.CandidateRef, Contacts.ContactSource 
                                    FROM Placements INNER JOIN   Contacts ON Placements.ContactId = Contacts.ContactId INNER JOIN Vacancies ON Placements.VacancyId = Vacancies.JobNumber 
                                    Where Vacancies.RegDate>= '{0}T00:00:00' AND Vacancies.RegDate <= '{1}T23:59:59'"
    Private _withPlacements As Boolean
    Private _withoutPlacements As Boolean

    ''' <summary>
    ''' The two flags are independent: both True gives placed and unplaced vacancies in one table,
    ''' and both False gives an empty table.
    ''' </summary>
    Public Sub New(includePlacements As Boolean, excludePlacements As Boolean)
        Me.withPlacements = includePlacements
        Me.withoutPlacements = excludePlacements
        AddHandler PeriodSelected, AddressOf GetVacancyData
    End Sub
    Public Property withPlacements As Boolean
        Get
            Return _withPlacements
        End Get
        Set(ByVal Value As Boolean)
            _withPlacements = Value
        End Set
    End Property
    Public Property withoutPlacements As Boolean
        Get
            Return _withoutPlacements
        End Get
        Set(ByVal Value As Boolean)
            _withoutPlacements = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter also refreshes startDateString so ReportStart stays in step. This is the way to
    ''' set a custom range without SetDates.
    ''' </summary>
    Public Property StartReport As DateTime
        Get
            Return startDate
        End Get
        Set(ByVal Value As DateTime)
            startDate = Value
            startDateString = startDate.ToString("dd MMM yyyy")
        End Set
    End Property
    ''' <summary>
    ''' The setter also refreshes endDateString, keeping ReportEnd consistent with the date the
    ''' queries use.
    ''' </summary>
    Public Property EndReport As DateTime
        Get
            Return endDate
        End Get
        Set(ByVal Value As DateTime)
            endDate = Value
            endDateString = endDate.ToString("dd MMM yyyy")
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until a date has been set by StartReport or SetDates; after that it holds
    ''' the "dd MMM yyyy" text.
    ''' </summary>
    Public ReadOnly Property ReportStart As String
        Get
            Return startDateString
        End Get
    End Property
    Public ReadOnly Property ReportEnd As String
        Get
            Return endDateString
        End Get
    End Property
    ''' <summary>
    ''' Read only by SetDates, as the anchor day from which the Day, Week or Month range is worked
    ''' out.
    ''' </summary>
    Public Property ReportDate As System.DateTime
        Get
            Return _reportDate
        End Get
        Set(ByVal Value As System.DateTime)
            _reportDate = Value
        End Set
    End Property
    Public Property Period As String
        Get
            Return reportPeriod
        End Get
        Set(ByVal Value As String)
            reportPeriod = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until GetVacancyData has reached SetResultsInTable at least once.
    ''' </summary>
    Public ReadOnly Property ResultsListing As DataTable
        Get
            Return dtResults
        End Get
    End Property

    ''' <summary>
    ''' Runs the queries for the current startDate and endDate and rebuilds the results.
    ''' SetResultsInTable is called even when both queries return no rows, so an empty period clears
    ''' the previous report. If a query throws, that call is skipped.
    ''' </summary>
    Public Sub GetVacancyData()
        Try
            ResultsList.Clear()
            If dtResults IsNot Nothing Then dtResults.Dispose()
            ' The wait cursor is restored in the Finally block, so it resets on both the success
            ' path and the error path.
            Cursor.Current = Cursors.WaitCursor
            If dt IsNot Nothing Then dt.Dispose()
            If withPlacements Then
                dt = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetVacsPlaced, startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd")))
                ' With zero rows the populate step is skipped, but dt is still disposed.
                If dt.Rows.Count > 0 Then
                    PopulatePlaced()
                End If
                dt.Dispose()
            End If
            If withoutPlacements Then
                dt = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetVacsNotPlaced, startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd")))
                If dt.Rows.Count > 0 Then
                    PopulateNotPlaced()
                End If
                dt.Dispose()
            End If
            SetResultsInTable()

        Catch ex As Exception
            MessageBox.Show("Cannot read vacancy data " & ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Maps each joined placement row to a record, then runs one extra Contacts query per row to
    ''' fetch Gender and IsEthnic. An exception stops the loop, but records added before it stay in
    ''' ResultsList and still reach the table.
    ''' </summary>
    Private Sub PopulatePlaced()
        Dim rec As TaldalioVacancyObj = Nothing
        Dim dt2 As DataTable = Nothing
        Try
            For Each row As DataRow In dt.Rows
                rec = New TaldalioVacancyObj()
                With rec
                    ' DataRow column lookup falls back to a case-insensitive match, so "Username"
                    ' finds the UserName column selected by the query.
                    .Consultant = row("Username").ToString()
                    .Username2 = row("Username2").ToString
                    .JobNumber = row("JobNumber").ToString
                    .Company = row("Company").ToString
                    .Client = row("DisplayName").ToString
                    ' RegDate is cast without a null check. The query's RegDate range filter
                    ' excludes NULL dates, so every row reaching here has one.
                    .RegDate = row.Item("RegDate")
                    .Position = row("JobTitle").ToString
                    .Location = row("Location").ToString()
                    .JobType = row("PermanentJob").ToString()
                    .JobStatus = row("JobStatus").ToString()
                    ' Status 0 maps to Open and every other value to Closed. A NULL Status makes
                    ' CInt throw, which ends the loop through the Catch.
                    If CInt(row("Status")) = 0 Then
                        rec.VacancyStatus = "Open"
                    Else
                        rec.VacancyStatus = "Closed"
                    End If
                    .Candidate = row("CandidateName").ToString
                    .Discipline = row("Discipline").ToString
                    ' DBNull cannot be assigned to a DateTime property, so a fixed placeholder
                    ' date is written into the row first. That placeholder then shows in the
                    ' output, and TimeToHire stays 0 for it.
                    If row.IsNull("DatePlaced") Then
                        row("DatePlaced") = New DateTime(2000, 1, 1)
                    End If
                    .DatePlaced = row.Item("DatePlaced")
                    If row.IsNull("StartDate") Then
                        row("StartDate") = New DateTime(2000, 1, 1)
                    End If
                    .StartDate = row.Item("StartDate")
                    .Fee = row("Fee").ToString()
                    .Source = row("VacancySource").ToString()
                    .CandidateId = row("ContactId").ToString()
                    ' Nothing assigned to a Boolean is False, so a NULL FullPart and a stored
                    ' false look the same in the output.
                    If row.IsNull("FullPart") Then
                        .IsNewClient = Nothing
                    Else
                        .IsNewClient = row.Item("FullPart")
                    End If
                    ' A NULL engagement type becomes the text "Not Specified", so the column never
                    ' holds an empty value for this case.
                    If row.IsNull("EngagementType") Then
                        .EngagementType = "Not Specified"
                    Else
                        .EngagementType = row.Item("EngagementType").ToString
                    End If
                End With
                'get candidate details
                If Not String.IsNullOrEmpty(rec.CandidateId) Then
                    ' Single quotes in the id are doubled so they cannot end the SQL string
                    ' literal early. This lookup runs once per row that has a ContactId.
                    dt2 = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format("Select Gender, IsEthnic From Contacts Where ContactId='{0}'", rec.CandidateId.Replace("'", "''")))
                    ' When no contact matches, Gender stays empty and IsEthnic stays False from
                    ' the constructor defaults.
                    If dt2.Rows.Count > 0 Then
                        Dim row2 As DataRow = dt2.Rows(0)
                        With rec
                            .Gender = row2.Item("Gender").ToString
                            If row2.IsNull("IsEthnic") Then
                                .IsEthnic = Nothing
                            Else
                                .IsEthnic = row2.Item("IsEthnic")
                            End If
                        End With
                    End If
                End If
                ' NULL salary and invoice values become 0 so the Decimal properties always hold a
                ' number.
                If Not row.IsNull("BillableSalary") Then
                    rec.Salary = row.Item("BillableSalary")
                Else
                    rec.Salary = 0
                End If
                If Not row.IsNull("InvoiceTotal") Then
                    rec.InvoiceTotal = row.Item("InvoiceTotal")
                Else
                    rec.InvoiceTotal = 0
                End If
                ' TotalDays is a Double, and assigning it to the Integer property rounds half to
                ' even. For example, 2.5 days becomes 2 and 3.5 becomes 4, and a placement dated
                ' before registration gives a negative value.
                If rec.DatePlaced <> New DateTime(2000, 1, 1) Then
                    rec.TimeToHire = (rec.DatePlaced - rec.RegDate).TotalDays
                End If
                ResultsList.Add(rec)
            Next
            dt2.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same mapping without the placement fields. Candidate, Source and Username2 keep
    ''' their defaults, DatePlaced and StartDate stay DateTime.MinValue, and Salary, InvoiceTotal
    ''' and TimeToHire stay 0.
    ''' </summary>
    Private Sub PopulateNotPlaced()
        Dim rec As TaldalioVacancyObj

        Try
            For Each row As DataRow In dt.Rows
                rec = New TaldalioVacancyObj()
                With rec
                    .Consultant = row("Username").ToString()
                    .JobNumber = row("JobNumber").ToString
                    .Company = row("Company").ToString
                    .Client = row("DisplayName").ToString
                    .RegDate = row.Item("RegDate")
                    .Position = row("JobTitle").ToString
                    .Location = row("Location").ToString()
                    .JobType = row("PermanentJob").ToString()
                    .JobStatus = row("JobStatus").ToString()
                    If CInt(row("Status")) = 0 Then
                        rec.VacancyStatus = "Open"
                    Else
                        rec.VacancyStatus = "Closed"
                    End If
                    .Fee = row("Fee").ToString()
                    .Discipline = row("Discipline").ToString
                    If row.IsNull("FullPart") Then
                        .IsNewClient = Nothing
                    Else
                        .IsNewClient = row.Item("FullPart")
                    End If
                    If row.IsNull("EngagementType") Then
                        .EngagementType = "Not Specified"
                    Else
                        .EngagementType = row.Item("EngagementType").ToString
                    End If

                End With
                ResultsList.Add(rec)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Creates dtResults on first use and empties it on later calls before filling it. An empty
    ''' ResultsList exits early, leaving an empty but existing table.
    ''' </summary>
    Private Sub SetResultsInTable()
        If dtResults IsNot Nothing Then
            dtResults.Clear()
        Else
            dtResults = CreateResultsTable()
        End If
        If ResultsList.Count = 0 Then Exit Sub
        Dim resultsrow As DataRow
        Try
            For Each infoObj As TaldalioVacancyObj In ResultsList
                resultsrow = dtResults.NewRow()
                With infoObj
                    resultsrow.Item("Consultant") = .Consultant
                    resultsrow.Item("Consultant2") = .Username2
                    resultsrow.Item("JobNumber") = .JobNumber
                    resultsrow.Item("Company") = .Company
                    resultsrow.Item("Client") = .Client
                    resultsrow.Item("Position") = .Position
                    resultsrow.Item("JobType") = .JobType
                    resultsrow.Item("JobStatus") = .JobStatus
                    ' .Date drops the time of day so only the calendar date is shown.
                    resultsrow.Item("RegDate") = .RegDate.Date
                    resultsrow.Item("Candidate") = .Candidate
                    resultsrow.Item("Source") = .Source
                    resultsrow.Item("Discipline") = .Discipline
                    ' Unplaced vacancies write DateTime.MinValue here. Placed rows that had no
                    ' date carry the placeholder set in PopulatePlaced.
                    resultsrow.Item("DatePlaced") = .DatePlaced.Date
                    resultsrow.Item("StartDate") = .StartDate.Date
                    resultsrow.Item("TimeToHire") = .TimeToHire
                    resultsrow.Item("Salary") = .Salary
                    ' The fee is copied as the text read from the database, with no numeric
                    ' conversion.
                    resultsrow.Item("Fee(%)") = .Fee
                    resultsrow.Item("InvoiceTotal") = .InvoiceTotal
                    resultsrow.Item("Status") = .VacancyStatus
                    resultsrow.Item("Gender") = .Gender
                    resultsrow.Item("Location") = .Location
                    resultsrow.Item("IsEthnic") = .IsEthnic
                    resultsrow.Item("IsNewClient") = .IsNewClient
                    resultsrow.Item("EngagementType") = .EngagementType
                End With

                dtResults.Rows.Add(resultsrow)
            Next
            ' Clearing here means ResultsList only holds data between the populate step and this
            ' copy.
            ResultsList.Clear()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Column order here sets the display order, which differs from the fill order in
    ''' SetResultsInTable. A column name used there but missing here throws, and that exception is
    ''' shown by SetResultsInTable's Catch.
    ''' </summary>
    Private Function CreateResultsTable() As DataTable
        Dim newDt As DataTable = New DataTable()
        Dim newColumn As DataColumn = New DataColumn()

        newColumn.ColumnName = "Consultant"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Consultant2"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "JobNumber"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Company"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "IsNewClient"
        newColumn.DataType = GetType(Boolean)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Status"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Client"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "JobType"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "EngagementType"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "JobStatus"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Discipline"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)


        newColumn = New DataColumn()
        newColumn.ColumnName = "Position"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)


        newColumn = New DataColumn()
        newColumn.ColumnName = "Location"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)


        newColumn = New DataColumn()
        newColumn.ColumnName = "RegDate"
        newColumn.DataType = GetType(System.DateTime)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        ' Holds the fee as stored text, which is why it is typed String rather than Decimal.
        newColumn.ColumnName = "Fee(%)"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)
        'added fee amount
        newColumn = New DataColumn()
        newColumn.ColumnName = "FeeAmount"
        newColumn.DataType = GetType(System.Decimal)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Candidate"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Gender"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "IsEthnic"
        newColumn.DataType = GetType(Boolean)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Source"
        newColumn.DataType = GetType(System.String)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "DatePlaced"
        newColumn.DataType = GetType(System.DateTime)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "StartDate"
        newColumn.DataType = GetType(System.DateTime)
        newDt.Columns.Add(newColumn)

        ' Whole days, matching the Integer TimeToHire property after rounding.
        newColumn = New DataColumn()
        newColumn.ColumnName = "TimeToHire"
        newColumn.DataType = GetType(Integer)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "Salary"
        newColumn.DataType = GetType(Decimal)
        newDt.Columns.Add(newColumn)

        newColumn = New DataColumn()
        newColumn.ColumnName = "InvoiceTotal"
        newColumn.DataType = GetType(Decimal)
        newDt.Columns.Add(newColumn)
        Return newDt

    End Function
    ''' <summary>
    ''' Derives startDate and endDate from _reportDate and reportPeriod, then rebuilds the display
    ''' strings. It must run before GetVacancyData unless the dates were set directly.
    ''' </summary>
    Public Sub SetDates()
        Try
            Select Case reportPeriod
                ' Start and end are the same day, and the query's T00:00:00 to T23:59:59 bounds
                ' cover that whole day.
                Case "Day"
                    startDate = _reportDate
                    endDate = _reportDate
                Case "Week"
                    Dim offset As Integer
                    'get start and end date of _reportDate
                    Select Case _reportDate.DayOfWeek
                        Case System.DayOfWeek.Monday
                            offset = 0
                        Case System.DayOfWeek.Tuesday
                            offset = -1
                        Case System.DayOfWeek.Wednesday
                            offset = -2
                        Case System.DayOfWeek.Thursday
                            offset = -3
                        Case System.DayOfWeek.Friday
                            offset = -4
                        Case System.DayOfWeek.Saturday
                            offset = -5
                        Case System.DayOfWeek.Sunday
                            offset = -6
                    End Select
                    ' Weeks run Monday to Sunday. For example, a Wednesday gets offset -2, giving
                    ' the Monday two days earlier, and endDate is that Monday plus 6, the Sunday.
                    ' Any time of day carried by _reportDate is ignored, because the queries use
                    ' only the yyyy-MM-dd part.
                    startDate = _reportDate.AddDays(offset)
                    endDate = startDate.AddDays(6)
                Case "Month"
                    ' Builds "1 MMM yyyy" text and parses it back with the current culture.
                    ' Formatting and parsing use the same culture's month names, so the round trip
                    ' matches. DaysInMonth supplies the last day, for example 28 for February in a
                    ' non-leap year and 29 in a leap year.
                    startDate = DateTime.Parse("1 " & _reportDate.ToString("MMM") & " " & _reportDate.ToString("yyyy"))
                    endDate =
                        DateTime.Parse(DateTime.DaysInMonth(_reportDate.Year, _reportDate.Month).ToString & " " & _reportDate.ToString("MMM") & " " & _reportDate.ToString("yyyy"))
            End Select
            ' Refreshed on every call, even when reportPeriod matched no case, so the strings
            ' always reflect the current dates.
            startDateString = startDate.ToString("dd MMM yyyy")
            endDateString = endDate.ToString("dd MMM yyyy")

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


End Class
''' <summary>
''' One report row, filled by the populate methods. The constructor gives defaults so unset fields
''' read as empty text, False, zero or DateTime.MinValue. Consultant, JobNumber, Company, Client,
''' Position, JobType, Candidate, Fee and EngagementType are not initialised and stay Nothing until
''' assigned.
''' </summary>
Public Class TaldalioVacancyObj
    Public Sub New()
        Username2 = String.Empty
        Gender = String.Empty
        IsEthnic = False
        IsNewClient = False
        SurveyContact = String.Empty
        VacancyStatus = String.Empty
        JobStatus = String.Empty
        CandidateId = String.Empty
        Source = String.Empty
        TimeToHire = 0
        Salary = 0
        InvoiceTotal = 0
        Location = String.Empty
        Discipline = String.Empty
        ' DateTime.MinValue here is what unplaced vacancies carry into the DatePlaced and
        ' StartDate columns.
        DatePlaced = DateTime.MinValue
        StartDate = DateTime.MinValue
        RegDate = DateTime.MinValue
    End Sub
    Public Property Consultant As String
    Public Property Username2 As String
    Public Property JobNumber As String
    Public Property VacancyStatus As String
    Public Property Company As String
    Public Property JobType As String
    Public Property JobStatus As String
    Public Property Client As String
    Public Property Position As String
    Public Property Location As String
    Public Property RegDate As DateTime

    Public Property Candidate As String
    Public Property CandidateId As String
    Public Property Source As String
    Public Property Discipline As String
    Public Property DatePlaced As DateTime
    Public Property StartDate As DateTime
    ''' <summary>
    ''' Stays 0 unless PopulatePlaced finds a real placement date.
    ''' </summary>
    Public Property TimeToHire As Integer
    Public Property Salary As Decimal
    Public Property Fee As String
    Public Property InvoiceTotal As Decimal
    Public Property Gender As String
    ''' <summary>
    ''' Being a plain Boolean, a NULL database value can only be shown as False.
    ''' </summary>
    Public Property IsEthnic As Boolean
    Public Property IsNewClient As Boolean

    Public Property SurveyContact As String
    Public Property EngagementType As String

End Class
