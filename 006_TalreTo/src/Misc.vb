' ViewDates pairs a period label with a start and end date. GPEstimate.GetGP queries one user's
' contracts that are active within a date range, sums an estimated weekly gross profit per
' contract according to its pay plan, and returns the total rounded to an integer.
Imports SoldeTec
Imports rsProps = RSProperties2.Properties
Imports rsConstants = RSFunctions2.Common.Constants

Public Class ViewDates
    Public Property Period As String
    Public Property StartDate As Date
    Public Property EndDate As Date
    Public Sub New(p As String, st As Date, en As Date)
        Period = p
        StartDate = st
        EndDate = en
    End Sub
End Class

Public Class GPEstimate
    Dim nullDateString As String = "2000-01-01"
    Dim dt As DataTable
    Public Function GetGP(user As String, startDateString As String, endDateString As String) As Integer
        Dim totalGP As Decimal = 0
        Dim fullCalendarWeekGP As Decimal
        ' Matches contracts starting on or before the range end that are either open-ended, with
        ' EndDate equal to the sentinel date in slot {2}, or end after the range start.
        Dim query As String = "Select ContractId, StartDate, EndDate, ChargeRate, PayRate, PayPlan, StandardHours From Contracts2 Where Username='{0}' AND
                                             ((StartDate <='{1}' AND EndDate = '{2}') OR (Startdate <= '{3}' AND Enddate> '{4}'))"
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Single quotes are doubled in each user-supplied value so the text stays inside its
            ' SQL literal.
            query = String.Format(query, Replace(user, "'", "''"), Replace(endDateString, "'", "''"), nullDateString, Replace(endDateString, "'", "''"), Replace(startDateString, "'", "''"))
            dt = SoldeTec.Application.DataService.DataServer.SQLQuery(query)
            If dt.Rows.Count = 0 Then
                Return 0
            End If
            For Each dr As DataRow In dt.Rows
                fullCalendarWeekGP = CType(dr("ChargeRate"), Decimal) - CType(dr("PayRate"), Decimal)
                If dr.IsNull("PayPlan") Then dr("PayPlan") = 0
                If dr.IsNull("StandardHours") Then dr("StandardHours") = 0.0
                ' Plan 0 uses margin times StandardHours, e.g. (25 - 20) × 37.5 = 187.5; plan 3
                ' counts five units of margin; other plans add nothing.
                Select Case CType(dr("PayPlan"), Integer)
                    Case 0 ' Hourly
                        totalGP += (CType(dr("StandardHours"), Decimal) * fullCalendarWeekGP)
                    Case 3
                        totalGP += 5 * fullCalendarWeekGP
                    Case Else
                End Select

            Next
            ' Convert.ToInt32 rounds halves to even, so 187.5 becomes 188.
            Return Convert.ToInt32(totalGP)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
        End Try
        ' Reached only after an exception has been shown, so a failed query yields 0.
        Return 0
    End Function

End Class
