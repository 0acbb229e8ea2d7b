''' <summary>
''' Holds one vacancy record as plain auto-implemented properties with no methods, so callers set
''' and read fields directly, in any order. Some strings start as empty text while others, such as
''' Consultant, JobNumber, Candidate and Fee, start as Nothing, so readers must handle both.
''' </summary>
Public Class VacancyObj
    Property Consultant As String
    Property JobNumber As String
    Property VacancyStatus As String = ""
    Property Company As String
    Property JobType As String
    Property JobStatus As String = String.Empty
    Property Client As String
    Property Position As String
    Property Location As String = ""
    Property VacSubSector As String = ""
    Property VacDiscipline As String = ""
    ''' <summary>
    ''' Nothing assigned to a Date gives Date.MinValue rather than a null, so an unset date reads as
    ''' 1 January of year 1; DatePlaced and StartDate behave the same way.
    ''' </summary>
    Property RegDate As Date = Nothing
    Property SalaryRange1 As Decimal
    Property SalaryRange2 As Decimal
    Property VacancyId As String
    Property CVsSent As Integer = 0
    Property FirstToLastCVSent As Integer = 0
    Property FirstInterviews As Integer = 0
    Property SecondInterviews As Integer = 0
    Property TotalInterviews As Integer = 0
    Property DaysTillInterview As Integer = 0
    Property DaysFirstSpread As Integer = 0
    Property DaysSecondSpread As Integer = 0
    Property Offers As Integer = 0
    Property OffersRejected As Integer = 0
    Property Candidate As String
    Property CandidateId As String = ""
    Property Source As String = ""
    Property CandidateRef As Integer = 0
    Property SubSector As String
    Property Discipline As String
    Property DatePlaced As Date = Nothing
    Property StartDate As Date = Nothing
    Property NoticePeriod As Integer = 0
    Property TimeToHire As Integer = 0
    Property Salary As Decimal = 0.0
    ''' <summary>
    ''' Fee is text while Salary and InvoiceTotal are Decimal, so it must be parsed before any
    ''' arithmetic.
    ''' </summary>
    Property Fee As String
    Property PaymentTerms As Decimal
    Property InvoiceTotal As Decimal = 0.0
    Property Gender As String = String.Empty
    Property IsEthnic As Boolean = False
    Property IsNewClient As Boolean = False
    Property SurveyContact As String = String.Empty
    Property Username2 As String = String.Empty
End Class
