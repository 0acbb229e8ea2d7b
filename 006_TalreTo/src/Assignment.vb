' Holds the details of one contract assignment as settable members: the parties involved, the
' role, the start and end dates, the charge, pay and mileage rates, the hours per payment, a
' numeric pay plan and free-text notes.
Imports RSDatasave2
Imports SoldeTec
Imports rsProps = RSProperties2.Properties
Imports rsConstants = RSFunctions2.Common.Constants
Imports rsApp = RSFunctions2.Common.Application

Public Class Assignment
Public Property ContractId As String
''' <summary>
''' Operative is a plain public field, unlike every other member, which is an auto-property.
''' </summary>
Public Operative As String
Public Property Company As String
Public Property JobTitle As String
Public Property Location As String
Public Property Team As String
Public Property HiringManager As String
Public Property Agency As String
Public Property UmbrellaCompany As String
Public Property StartDate As Date
Public Property EndDate As Date
Public Property ChargeRate As Decimal
Public Property PayRate As Decimal
Public Property MileageRate As Decimal
Public Property HoursPerPayment As Decimal
Public Property PayPlan As Integer
Public Property Notes As String


End Class
