''' <summary>
''' One booking of an operative for a week (an OperativesTime row of the shared dataset), edited in
''' place, the columns the grid hides included.
''' </summary>
Public Class Operative
    Inherits RowEditor

    Public Sub New(ByVal operativesTimeId As String)
        MyBase.New("OperativesTime", operativesTimeId, New String() {"OperativeName", "JobTitle", "MobileTel", "SiteName",
            "TimeSheetNo", "PayrollNo", "PAYE", "StartDate", "EndDate", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun",
            "HoursOfWork", "MonHours", "TueHours", "WedHours", "ThuHours", "FriHours", "SatHours", "SunHours",
            "BasicHours", "OT1Hours", "OT2Hours", "OT3Hours", "BasicPay", "BasicCharge", "OT1Pay", "OT1Charge",
            "OT2Pay", "OT2Charge", "OT3Pay", "OT3Charge", "DayPremium", "PaymentMade", "Notes", "PayRollNotes"})
        Text = "Operative - " & Row("OperativeName").ToString
    End Sub

End Class
