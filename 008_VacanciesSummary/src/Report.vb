' Builds a per-vacancy summary table for one reporting period from database queries. The period is
' set either through StartReport and EndReport or by SetDates from ReportDate and Period.
' GetVacancyData, which the constructor also wires to the PeriodSelected event, reads placed and
' unplaced vacancies into ResultsList as VacancyObj items. It then adds subsectors and interview,
' CV and offer figures from the tables GetAddedData loads, and copies everything into dtResults,
' exposed as ResultsListing. The fields dt, AllInts, AllCVs and dtOffers carry data between these
' steps, so their order in GetVacancyData matters, and errors appear as message boxes instead of
' reaching the caller.
Option Explicit On
Imports System.Windows.Forms
Public Class Report


#Region "Members"
    ''' <summary>
    ''' Working table for the current vacancy query. It holds the placed query's rows and is then
    ''' replaced by the unplaced query's rows; PopulatePlaced and PopulateNotPlaced read it.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Selects the SetDates branch. Only "Day", "Week" and "Month" change the dates; any other
    ''' value leaves startDate and endDate as they were.
    ''' </summary>
    Private reportPeriod As String = "Month"
    Private _reportDate As Date = Date.Today
    ''' <summary>
    ''' Inclusive bounds of the report. The queries use only their date part, formatted as
    ''' yyyy-MM-dd.
    ''' </summary>
    Private startDate As Date
    Private endDate As Date
    ''' <summary>
    ''' Display form (dd MMM yyyy) of the bounds, kept in step by the date property setters and by
    ''' SetDates.
    ''' </summary>
    Private startDateString As String
    Private endDateString As String
    ''' <summary>
    ''' Intermediate per-vacancy records. The two Populate methods fill it, the later steps update
    ''' the items in place, and SetResultsInTable empties it again.
    ''' </summary>
    Private ResultsList As New List(Of VacancyObj)
    Private dtResults As DataTable
    Private daysInMonth() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
    ''' <summary>
    ''' Vacancies registered between the two dates that have no placement row. {0} and {1} take
    ''' yyyy-MM-dd, and the fixed times make both end days fully included; NOT EXISTS keeps this set
    ''' apart from vacancies that have a placement.
    ''' </summary>
    Private GetVacsNotPlaced As String = "SELECT Vacancies.JobNumber, Vacancies.UserName, Vacancies.Location, Vacancies.JobStatus, Vacancies.Company, Vacancies.DisplayName,Vacancies.RegDate, Vacancies.VacancyId, Vacancies.JobTitle, Vacancies.Status, Vacancies.Salary as SalaryRange1, Vacancies.Salary1 as SalaryRange2, Vacancies.PaymentTerms,Vacancies.Fee, Vacancies.Discipline as VacDiscipline, Vacancies.PermanentJob From Vacancies Where Vacancies.RegDate>= '{0}T00:00:00' AND Vacancies.RegDate <= '{1}T23:59:59' AND Not Exists(select PlacementId from Placements where Vacancies.JobNumber=VacancyId)"

    Private notInTeam As String = "SELECT Vacancies.JobNumber, Vacancies.UserName, Vacancies.Company, Vacancies.JobStatus, Vacancies.JobTitle, Vacancies.DisplayName, Vacancies.JobStatus,Vacancies.Sector,Vacancies.Location, Vacancies.RegDate, Vacancies.Fee, Vacancies.PermanentJob, Vacancies.Discipline as VacDiscipline FROM  Vacancies INNER JOIN  Users ON Vacancies.UserId = Users.UserId WHERE (Users.TeamId IS NULL) OR (Users.Teamid = '')"
    ''' <summary>
    ''' Interviews registered on or after the start date, with no upper bound. GetInterviewTotals
    ''' relies on the ORDER BY InterviewDate when it takes the first matching row as the earliest.
    ''' </summary>
    Private GetInts As String = "Select VacancyId, InterviewNo, InterviewDate From Interviews Where RegDate >= '{0}T00:00:00' order by InterviewDate"
    Private Interviews As DataTable
    Private GetAllInts As String = "Select VacancyId, InterviewNo, InterviewDate From Interviews order by InterviewDate"
    Private AllInts As DataTable
    ''' <summary>
    ''' CVs marked sent on or after the start date, with no end bound. CVSent is compared with the
    ''' text 'True'.
    ''' </summary>
    Private GetAllCVsSent As String = "Select JobNumber, DateCVSent From CandidatesList2 Where CVSent = 'True' AND  DateCVSent >= '{0}T00:00:00'"
    Private AllCVs As DataTable
    Private GetAllPlaced As String = "Select DisplayName, VacancyId, DatePlaced, StartDate, Fee, BillableSalary, InvoiceTotal from Placements Where DatePlaced >= '{0}T00:00:00'"
    Private dtPlaced As DataTable

    ''' <summary>
    ''' One row per placement, joined to its vacancy and candidate contact, for vacancies registered
    ''' in the period, so a vacancy with several placements yields several results.
    ''' Contacts.Discipline is the candidate's discipline, while the vacancy's own one is aliased
    ''' VacDiscipline.
    ''' </summary>
    Private GetVacsPlaced As String = "SELECT Vacancies.JobNumber, Vacancies.UserName, Vacancies.JobStatus, Vacancies.Location, Vacancies.Company, Vacancies.DisplayName, Vacancies.RegDate, Vacancies.VacancyId, Vacancies.JobTitle, Vacancies.Status, Vacancies.Salary as SalaryRange1, Vacancies.Salary1 as SalaryRange2, Vacancies.PaymentTerms, Vacancies.Fee, Vacancies.PermanentJob, Placements.DisplayName AS CandidateName, Vacancies.Discipline as VacDiscipline, Placements.DatePlaced, Placements.StartDate, Placements.BillableSalary, Placements.InvoiceTotal, Contacts.CandidateRef, Contacts.Discipline, Contacts.ContactId, Contacts.ContactSource FROM Placements INNER JOIN   Contacts ON Placements.ContactId = Contacts.ContactId INNER JOIN Vacancies ON Placements.VacancyId = Vacancies.JobNumber Where Vacancies.RegDate>= '{0}T00:00:00' AND Vacancies.RegDate <= '{1}T23:59:59'"
    ''' <summary>
    ''' Offered candidate entries from the start date on. Unlike the other templates, {0} gets no
    ''' time part here.
    ''' </summary>
    Private GetOffers As String = "Select JobNumber, RejectedOffer From CandidatesList2 Where Offered='true' and RegDate>='{0}'"
    Private dtOffers As DataTable
    ''' <summary>
    ''' Every segment assignment, whatever the object. AddSubSectors matches ObjectId against both
    ''' vacancy job numbers and candidate contact ids.
    ''' </summary>
    Private GetSubSectors As String = "SELECT Segments.Segment, SgmtInstances.ObjectId FROM Segments INNER JOIN SgmtInstances ON Segments.SegmentId = SgmtInstances.SegmentId"
    Private dtSubsectors As DataTable

#End Region

#Region "Event"

    Public Event PeriodSelected(ByVal StartDateString As String, ByVal EndDateString As String)

#End Region

#Region "Methods"

    Public Sub New()
        ' The handler ignores the event's two strings and works from startDate and endDate, so the
        ' dates must be set before the event is raised.
        AddHandler PeriodSelected, AddressOf GetVacancyData
    End Sub


#End Region

#Region "Properties"
    Public Property StartReport As Date
        Get
            Return startDate
        End Get
        Set(value As Date)
            ' Also refreshes the display string, so ReportStart stays in step with the date.
            startDate = value
            startDateString = startDate.ToString("dd MMM yyyy")
        End Set
    End Property

    Public Property EndReport As Date
        Get
            Return endDate
        End Get
        Set(value As Date)
            endDate = value
            endDateString = endDate.ToString("dd MMM yyyy")
        End Set
    End Property


    Public ReadOnly Property ReportStart() As String
        Get
            Return startDateString
        End Get
    End Property

    Public ReadOnly Property ReportEnd() As String
        Get
            Return endDateString
        End Get

    End Property


    Public Property ReportDate() As Date
        Get
            Return _reportDate
        End Get
        Set(ByVal value As Date)
            _reportDate = value
        End Set
    End Property
    Public Property Period() As String
        Get
            Return reportPeriod
        End Get
        Set(ByVal Val As String)
            reportPeriod = Val
        End Set
    End Property
    ''' <summary>
    ''' The table built by the last GetVacancyData run; Nothing before the first run.
    ''' </summary>
    Public ReadOnly Property ResultsListing As DataTable
        Get
            Return dtResults
        End Get
    End Property
#End Region

#Region "Subbies"

    ''' <summary>
    ''' Runs the whole report for the current startDate and endDate: placed rows first, unplaced
    ''' rows after, then the steps that add figures to each item. Those steps all walk ResultsList,
    ''' so they must run before SetResultsInTable empties it. GetAddedData must precede the
    ''' interview, CV and offer steps because they read the tables it loads. An exception not caught
    ''' inside a step ends the run here with a message box.
    ''' </summary>
    Public Sub GetVacancyData()

        Try
            ' Drops items left by a run that failed before SetResultsInTable, so they are not
            ' reported twice.
            ResultsList.Clear()
            If Not dtResults Is Nothing Then
                ' The previous run's table goes away here; SetResultsInTable builds the new one at
                ' the end.
                dtResults.Dispose()
            End If


            Cursor.Current = Cursors.WaitCursor

            If Not dt Is Nothing Then
                dt.Dispose()
            End If
            ' Example: bounds on the 1st and the 30th of a month become RegDate >= '…-01T00:00:00'
            ' AND RegDate <= '…-30T23:59:59'.
            dt = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetVacsPlaced, startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd")))

            If dt.Rows.Count > 0 Then
                PopulatePlaced()
            End If

            ' dt is replaced rather than appended to, because PopulatePlaced has already copied
            ' its rows into ResultsList.
            dt.Dispose()
            dt = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetVacsNotPlaced, startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd")))
            If dt.Rows.Count > 0 Then
                PopulateNotPlaced()
            End If
            AddSubSectors()
            GetAddedData()
            GetInterviewTotals()
            GetCVTotals()
            DaysFirstToLastCV()
            CalculateOffers()
            'add root records in dtResults
            SetResultsInTable()
        Catch ex As Exception
            MessageBox.Show("Cannot read vacancy data " & ex.ToString)
        Finally
            ' Restores the cursor whether or not a step failed.
            Cursor.Current = Cursors.Default

        End Try
    End Sub
    ''' <summary>
    ''' Turns each placed-vacancy row in dt into a VacancyObj. Nulls in the salary ranges and
    ''' payment terms are written back into the row as zero before they are read, so the assignments
    ''' below never receive DBNull; these writes change only the in-memory row. The whole loop sits
    ''' in one Try, so an error on one row shows a message and stops the remaining rows, while the
    ''' items already added stay in ResultsList.
    ''' </summary>
    Private Sub PopulatePlaced()

        Try
            Dim vacancy As VacancyObj
            For Each dr As DataRow In dt.Rows
                vacancy = New VacancyObj
                vacancy.Consultant = dr.Item("Username").ToString
                vacancy.JobNumber = dr.Item("JobNumber").ToString
                vacancy.Company = dr.Item("Company").ToString
                vacancy.Client = dr.Item("DisplayName").ToString
                vacancy.RegDate = dr.Item("RegDate")
                vacancy.VacancyId = dr.Item("VacancyId").ToString
                vacancy.Position = dr.Item("JobTitle").ToString
                vacancy.Location = dr.Item("Location").ToString
                vacancy.JobType = dr.Item("PermanentJob").ToString
                vacancy.JobStatus = dr.Item("JobStatus").ToString
                ' Status is numeric: 0 means open and any other value closed. A DBNull here makes
                ' CInt throw, which ends the loop through the Catch.
                If CInt(dr.Item("Status")) = 0 Then
                    vacancy.VacancyStatus = "Open"
                Else
                    vacancy.VacancyStatus = "Closed"
                End If
                If dr.IsNull("SalaryRange1") Then
                    dr.Item("SalaryRange1") = 0.0
                End If
                If dr.IsNull("SalaryRange2") Then
                    dr.Item("SalaryRange2") = 0.0
                End If
                If dr.IsNull("PaymentTerms") Then
                    dr.Item("PaymentTerms") = 0
                End If
                vacancy.SalaryRange1 = dr.Item("SalaryRange1")
                vacancy.SalaryRange2 = dr.Item("SalaryRange2")
                vacancy.PaymentTerms = dr.Item("PaymentTerms")
                vacancy.Candidate = dr.Item("CandidateName").ToString
                vacancy.Discipline = dr.Item("Discipline").ToString
                ' A null placement date or start date becomes a 1 Jan 2000 placeholder. The notice
                ' period below is worked out from it; the time to hire stays 0 without a placement date.
                If dr.IsNull("DatePlaced") Then
                    dr.Item("DatePlaced") = New Date(2000, 1, 1)
                End If
                vacancy.DatePlaced = dr.Item("DatePlaced")
                If dr.IsNull("StartDate") Then
                    dr.Item("StartDate") = New Date(2000, 1, 1)
                End If
                vacancy.StartDate = dr.Item("StartDate")
                ' Fee is kept as text and later goes to the Fee(%) column.
                vacancy.Fee = dr.Item("Fee").ToString
                vacancy.SubSector = ""
                vacancy.Source = dr.Item("ContactSource").ToString
                vacancy.CandidateId = dr.Item("ContactId").ToString
                vacancy.VacDiscipline = dr.Item("VacDiscipline").ToString
                ' BillableSalary, InvoiceTotal and CandidateRef fall back to 0 when null; unlike
                ' the salary ranges, the row itself is left unchanged.
                If Not dr.IsNull("BillableSalary") Then
                    vacancy.Salary = dr.Item("BillableSalary")
                Else
                    vacancy.Salary = 0
                End If
                If Not dr.IsNull("InvoiceTotal") Then
                    vacancy.InvoiceTotal = dr.Item("InvoiceTotal")
                Else
                    vacancy.InvoiceTotal = 0
                End If
                If Not dr.IsNull("CandidateRef") Then
                    vacancy.CandidateRef = dr.Item("CandidateRef")
                Else
                    vacancy.CandidateRef = 0
                End If
                ' Both values are Date, so this branch always runs. TimeSpan.Days drops any part
                ' day: placed at noon and starting at 9am five days later gives 4.
                If IsDate(vacancy.StartDate) And IsDate(vacancy.DatePlaced) Then
                    Dim difference As TimeSpan
                    difference = vacancy.StartDate.Subtract(vacancy.DatePlaced)
                    vacancy.NoticePeriod = difference.Days
                End If
                ' Example: placed 20 days after the vacancy was registered gives TimeToHire 20.
                If vacancy.DatePlaced <> New Date(2000, 1, 1) Then
                    Dim difference1 As TimeSpan
                    difference1 = vacancy.DatePlaced.Subtract(vacancy.RegDate)
                    vacancy.TimeToHire = difference1.Days
                End If
                ResultsList.Add(vacancy)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same mapping as PopulatePlaced, for rows with no placement. Candidate, placement, salary,
    ''' invoice and source fields are not assigned here and keep their VacancyObj defaults.
    ''' </summary>
    Private Sub PopulateNotPlaced()

        Try
            Dim Vacancy As VacancyObj
            For Each dr As DataRow In dt.Rows
                Vacancy = New VacancyObj
                Vacancy.Consultant = dr.Item("Username").ToString
                Vacancy.JobNumber = dr.Item("JobNumber").ToString
                Vacancy.Company = dr.Item("Company").ToString
                Vacancy.Client = dr.Item("DisplayName").ToString
                Vacancy.RegDate = dr.Item("RegDate")
                Vacancy.VacancyId = dr.Item("VacancyId").ToString
                Vacancy.Position = dr.Item("JobTitle").ToString
                Vacancy.Location = dr.Item("Location").ToString
                Vacancy.JobType = dr.Item("PermanentJob").ToString
                Vacancy.JobStatus = dr.Item("JobStatus").ToString
                If CInt(dr.Item("Status")) = 0 Then
                    Vacancy.VacancyStatus = "Open"
                Else
                    Vacancy.VacancyStatus = "Closed"
                End If
                If dr.IsNull("SalaryRange1") Then
                    dr.Item("SalaryRange1") = 0.0
                End If
                If dr.IsNull("SalaryRange2") Then
                    dr.Item("SalaryRange2") = 0.0
                End If
                If dr.IsNull("PaymentTerms") Then
                    dr.Item("PaymentTerms") = 0
                End If
                Vacancy.SalaryRange1 = dr.Item("SalaryRange1")
                Vacancy.SalaryRange2 = dr.Item("SalaryRange2")
                Vacancy.PaymentTerms = dr.Item("PaymentTerms")

                Vacancy.Fee = dr.Item("Fee").ToString
                Vacancy.VacDiscipline = dr.Item("VacDiscipline").ToString
                ResultsList.Add(Vacancy)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Copies ResultsList into a freshly built dtResults, one row per item, then empties the list.
    ''' With an empty list the result is a table with every column and no rows. Dates are stored as
    ''' .Date, so only the day part reaches the table. The column names used here must match
    ''' CreateResultsTable exactly, or the assignment throws.
    ''' </summary>
    Private Sub SetResultsInTable()
        dtResults = CreateResultsTable()
        Dim dr As DataRow
        If ResultsList.Count <> 0 Then
            Try
                For Each Vacancy As VacancyObj In ResultsList
                    dr = dtResults.NewRow
                    dr("Consultant") = Vacancy.Consultant
                    dr("JobNumber") = Vacancy.JobNumber
                    dr("Company") = Vacancy.Company
                    dr("Client") = Vacancy.Client
                    dr("Position") = Vacancy.Position
                    dr("JobType") = Vacancy.JobType
                    dr("JobStatus") = Vacancy.JobStatus
                    dr("RegDate") = Vacancy.RegDate.Date
                    dr("VacancyId") = Vacancy.VacancyId
                    dr("CVsSent") = Vacancy.CVsSent
                    dr("FirstToLastCVSent") = Vacancy.FirstToLastCVSent
                    dr("FirstInterviews") = Vacancy.FirstInterviews
                    dr("SecondInterviews") = Vacancy.SecondInterviews
                    dr("TotalInterviews") = Vacancy.TotalInterviews
                    dr("DaysTillInterview") = Vacancy.DaysTillInterview
                    dr("DaysFirstSpread") = Vacancy.DaysFirstSpread
                    dr("DaysSecondSpread") = Vacancy.DaysSecondSpread
                    dr("Offers") = Vacancy.Offers
                    dr("OffersRejected") = Vacancy.OffersRejected
                    dr("Candidate") = Vacancy.Candidate
                    dr("Source") = Vacancy.Source
                    dr("CandidateRef") = Vacancy.CandidateRef
                    dr("SubSector") = Vacancy.SubSector
                    dr("Discipline") = Vacancy.Discipline
                    dr("DatePlaced") = Vacancy.DatePlaced.Date
                    dr("StartDate") = Vacancy.StartDate.Date
                    dr("NoticePeriod") = Vacancy.NoticePeriod
                    dr("TimeToHire") = Vacancy.TimeToHire

                    dr("Salary") = Vacancy.Salary
                    ' Fee(%) takes the Fee text, while FeeAmount below takes PaymentTerms.
                    dr("Fee(%)") = Vacancy.Fee
                    dr("InvoiceTotal") = Vacancy.InvoiceTotal
                    dr("Status") = Vacancy.VacancyStatus
                    dr("SalaryRangeLow") = Vacancy.SalaryRange1
                    dr("SalaryRangeHigh") = Vacancy.SalaryRange2
                    dr("FeeAmount") = Vacancy.PaymentTerms
                    dr("Location") = Vacancy.Location
                    ' JobSubsector holds the vacancy's segment and SubSector the candidate's;
                    ' AddSubSectors sets both.
                    dr("JobSubsector") = Vacancy.VacSubSector
                    dr("VacDiscipline") = Vacancy.VacDiscipline
                    dtResults.Rows.Add(dr)
                Next
                ' Because the list is emptied here, every step that fills in an item has to run
                ' before this method.
                ResultsList.Clear()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Looks up a segment for each result item. ObjectId is compared with the job number to get the
    ''' vacancy's subsector, and with the candidate contact id to get the candidate's subsector.
    ''' When several segments match, First takes whichever row the query returned first. Items with
    ''' no match keep their existing values, and the candidate lookup is skipped when CandidateId is
    ''' empty.
    ''' </summary>
    Private Sub AddSubSectors()

        dtSubsectors = SoldeTec.Application.DataService.DataServer.SQLQuery(GetSubSectors)
        If dtSubsectors.Rows.Count <> 0 Then
            For Each vac In ResultsList
                ' The Count check guards First, which throws on an empty sequence.
                If dtSubsectors.AsEnumerable.Where(Function(row) row.Field(Of String)("ObjectId") = vac.JobNumber).Count > 0 Then
                    vac.VacSubSector = dtSubsectors.AsEnumerable().Where(Function(x) x.Item("ObjectId") = vac.JobNumber).Select(Function(x) x.Item("Segment").ToString).First
                End If
                If Not String.IsNullOrEmpty(vac.CandidateId) Then
                    If dtSubsectors.AsEnumerable.Where(Function(row) row.Field(Of String)("ObjectId") = vac.CandidateId).Count <> 0 Then
                        vac.SubSector = dtSubsectors.AsEnumerable().Where(Function(x) x.Item("ObjectId") = vac.CandidateId).Select(Function(x) x.Item("Segment").ToString).First
                    End If
                End If
            Next
            dtSubsectors.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Loads the three lookup tables that the per-vacancy counts read: interviews, sent CVs and
    ''' offers, each bounded only by startDate. The Finally resets the cursor to Default, so the
    ''' wait cursor set by GetVacancyData ends here even though later steps continue.
    ''' </summary>
    Private Sub GetAddedData()
        Try
            Cursor.Current = Cursors.WaitCursor
            AllInts = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetInts, startDate.ToString("yyyy-MM-dd")))
            AllCVs = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetAllCVsSent, startDate.ToString("yyyy-MM-dd")))

            dtOffers = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(GetOffers, startDate.ToString("yyyy-MM-dd")))
            For Each dr As DataRow In dtOffers.Rows
                ' CalculateOffers reads RejectedOffer with Field(Of Boolean), which cannot take
                ' DBNull, so nulls become False first.
                If dr.IsNull("RejectedOffer") Then
                    dr.Item("RejectedOffer") = False
                    dr.EndEdit()
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Counts offers and rejected offers per vacancy by matching JobNumber in dtOffers. Example:
    ''' three offer rows for a job, one with RejectedOffer True, give Offers 3 and OffersRejected 1.
    ''' When dtOffers has no rows, both values keep the VacancyObj defaults.
    ''' </summary>
    Private Sub CalculateOffers()
        If dtOffers.Rows.Count <> 0 Then
            Try
                For Each vac In ResultsList
                    vac.Offers = dtOffers.AsEnumerable.Where(Function(row) row.Field(Of String)("JobNumber") = vac.JobNumber).Count
                    ' VB's And does not short-circuit, so both sides are evaluated for every row.
                    vac.OffersRejected = dtOffers.AsEnumerable.Where(Function(row) row.Field(Of Boolean)("RejectedOffer") And row.Field(Of String)("JobNumber") = vac.JobNumber).Count
                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills interview counts and timings per vacancy from AllInts, using DataTable.Select filters
    ''' on the job number. FirstInterviews and SecondInterviews count rows numbered 1 and 2;
    ''' TotalInterviews counts rows of any number.
    ''' </summary>
    Private Sub GetInterviewTotals()
        Dim drs() As DataRow

        Try
            For Each vac As VacancyObj In ResultsList
                drs = AllInts.Select(String.Format("VacancyId = '{0}' AND InterviewNo = 1", vac.JobNumber))
                vac.FirstInterviews = drs.Length
                drs = AllInts.Select(String.Format("VacancyId = '{0}' AND InterviewNo = 2", vac.JobNumber))
                vac.SecondInterviews = drs.Length
                drs = AllInts.Select(String.Format("VacancyId = '{0}'", vac.JobNumber))
                vac.TotalInterviews = drs.Length

                drs = AllInts.Select(String.Format("VacancyId = '{0}' AND InterviewNo=1", vac.JobNumber))

                ' drs(0) is taken as the earliest first interview, relying on the InterviewDate
                ' order of the loaded rows. Example: a first interview 6 days after registration
                ' gives DaysTillInterview 6.
                If drs.Length > 0 Then

                    Dim difference As TimeSpan = CDate(drs(0).Item("InterviewDate")).Subtract(vac.RegDate)
                    vac.DaysTillInterview = difference.Days
                End If
                ' Sentinels for the min/max scan. They only feed a result when two or more
                ' interviews of that round exist, and by then both have been replaced by real
                ' dates.
                Dim IntOneMin As Date = New Date(2030, 1, 1)
                Dim IntOneMax As Date = New Date(2000, 1, 1)
                Dim IntTwoMin As Date = New Date(2030, 1, 1)
                Dim IntTwoMax As Date = New Date(2000, 1, 1)

                drs = AllInts.Select(String.Format("VacancyId = '{0}'", vac.JobNumber))
                For Each Interview In drs
                    If CInt(Interview.Item("InterviewNo")) = 1 Then
                        If CDate(Interview.Item("InterviewDate")) < IntOneMin Then
                            IntOneMin = CDate(Interview.Item("InterviewDate"))
                        End If
                        If CDate(Interview.Item("InterviewDate")) > IntOneMax Then
                            IntOneMax = CDate(Interview.Item("InterviewDate"))
                        End If
                    End If
                    If CInt(Interview.Item("InterviewNo")) = 2 Then
                        If CDate(Interview.Item("InterviewDate")) < IntTwoMin Then
                            IntTwoMin = CDate(Interview.Item("InterviewDate"))
                        End If
                        If CDate(Interview.Item("InterviewDate")) > IntTwoMax Then
                            IntTwoMax = CDate(Interview.Item("InterviewDate"))
                        End If
                    End If
                Next
                ' The spread is the days between the earliest and latest interview of the round.
                ' Example: first interviews 2, 5 and 9 days after the same day give 7; zero or one
                ' interview gives 0.
                If vac.FirstInterviews > 1 Then
                    vac.DaysFirstSpread = IntOneMax.Subtract(IntOneMin).Days
                Else
                    vac.DaysFirstSpread = 0
                End If
                If vac.SecondInterviews > 1 Then
                    vac.DaysSecondSpread = IntTwoMax.Subtract(IntTwoMin).Days
                Else
                    vac.DaysSecondSpread = 0
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Cannot read Interview data " & ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Counts sent CVs per vacancy by job number; the query has already dropped rows from before
    ''' startDate.
    ''' </summary>
    Private Sub GetCVTotals()
        Dim drs() As DataRow
        Try
            For Each vac As VacancyObj In ResultsList
                drs = AllCVs.Select(String.Format("JobNumber = '{0}'", vac.JobNumber))
                vac.CVsSent = drs.Length

            Next

        Catch ex As Exception
            MessageBox.Show("Cannot read CV data " & ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Works out the days between the earliest and latest CV sent for each vacancy, using one
    ''' DataView that is re-filtered and sorted for each item. With zero or one CV the value stays
    ''' at its default. Example: CVs sent 3, 6 and 10 days after the same day give 10 minus 3 = 7.
    ''' </summary>
    Private Sub DaysFirstToLastCV()
        Dim dv As DataView
        Dim difference As TimeSpan
        Dim rw1 As DataRowView
        Dim rw2 As DataRowView
        Try
            dv = New DataView(AllCVs)


            For Each vac As VacancyObj In ResultsList
                dv.RowFilter = String.Format("JobNumber='{0}'", vac.JobNumber)
                dv.Sort = "DateCVSent ASC"

                Select Case dv.Count
                    Case 0
                        'do nothing
                    Case 1
                        'do nothing
                    Case Is > 1
                        ' After the ascending sort, the last row is the latest send and row 0 the
                        ' earliest.
                        rw1 = dv.Item(dv.Count - 1)
                        rw2 = dv.Item(0)
                        difference = CDate(rw1.Item("DateCVSent")).Subtract(CDate(rw2.Item("DateCVSent")))
                        vac.FirstToLastCVSent = difference.Days
                End Select

            Next

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the empty schema for dtResults. Column order here is the order callers see, and the
    ''' types limit what SetResultsInTable may store: SalaryRangeLow is Decimal and CandidateRef
    ''' Integer, for example. The local dt shadows the class field, so the working query table is
    ''' untouched.
    ''' </summary>
    Private Function CreateResultsTable() As DataTable
        Dim dt As New DataTable
        Dim dc As DataColumn
        dc = New DataColumn
        dc.ColumnName = "Consultant"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "JobNumber"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Company"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Status"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Client"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "JobType"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "JobStatus"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "JobSubsector"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "VacDiscipline"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)


        dc = New DataColumn
        dc.ColumnName = "Position"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Location"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "RegDate"
        dc.DataType = GetType(Date)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "VacancyId"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "SalaryRangeLow"
        dc.DataType = GetType(Decimal)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "SalaryRangeHigh"
        dc.DataType = GetType(Decimal)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Fee(%)"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "FeeAmount"
        dc.DataType = GetType(Decimal)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "CVsSent"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "FirstToLastCVSent"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "FirstInterviews"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "SecondInterviews"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "TotalInterviews"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "DaysTillInterview"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "DaysFirstSpread"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "DaysSecondSpread"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Offers"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "OffersRejected"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Candidate"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Source"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn

        dc.ColumnName = "CandidateRef"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "SubSector"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Discipline"
        dc.DataType = GetType(String)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "DatePlaced"
        dc.DataType = GetType(Date)
        dt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "StartDate"
        dc.DataType = GetType(Date)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "NoticePeriod"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "TimeToHire"
        dc.DataType = GetType(Integer)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "Salary"
        dc.DataType = GetType(Decimal)
        dt.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "InvoiceTotal"
        dc.DataType = GetType(Decimal)
        dt.Columns.Add(dc)
        Return dt


    End Function
    ''' <summary>
    ''' Derives startDate and endDate from _reportDate and reportPeriod and refreshes both display
    ''' strings; it does not run the report. Day gives a single date, Week gives Monday to Sunday of
    ''' the week that contains the report date, and Month gives the first to the last day of its
    ''' month.
    ''' </summary>
    Public Sub SetDates()

        'create start and end dates
        Dim daysDifference As Integer
        Try
            Select Case reportPeriod
                Case "Day"
                    startDate = _reportDate
                    endDate = _reportDate
                Case "Week"
                    ' Offset back to Monday. A Wednesday gives -2, so the week starts two days
                    ' earlier and ends six days after that, on Sunday.
                    Select Case _reportDate.DayOfWeek
                        Case DayOfWeek.Monday
                            daysDifference = 0
                        Case DayOfWeek.Tuesday
                            daysDifference = -1
                        Case DayOfWeek.Wednesday
                            daysDifference = -2
                        Case DayOfWeek.Thursday
                            daysDifference = -3
                        Case DayOfWeek.Friday
                            daysDifference = -4
                        Case DayOfWeek.Saturday
                            daysDifference = -5
                        Case DayOfWeek.Sunday
                            daysDifference = -6
                    End Select
                    startDate = _reportDate.AddDays(daysDifference)
                    endDate = startDate.AddDays(6)
                Case "Month"
                    ' The month bounds are built as text and parsed back, with the current culture
                    ' used for both the month abbreviation and the parse. Date.DaysInMonth
                    ' supplies the last day, so a leap-year February ends on the 29th.
                    startDate = Date.Parse("1 " & _reportDate.ToString("MMM") & " " & _reportDate.ToString("yyyy"))
                    endDate = Date.Parse(Date.DaysInMonth(_reportDate.Year, _reportDate.Month).ToString & " " & _reportDate.ToString("MMM") & " " & _reportDate.ToString("yyyy"))
            End Select
            ' Written to the fields directly rather than through StartReport and EndReport, in the
            ' same dd MMM yyyy format.
            startDateString = startDate.ToString("dd MMM yyyy")
            endDateString = endDate.ToString("dd MMM yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
End Class
