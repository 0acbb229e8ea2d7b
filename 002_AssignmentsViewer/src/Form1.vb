''' <summary>
''' Shows contract assignments joined to their contacts in a read-only grid, filtered by a date
''' range and an optional consultant. The range lives in startDate and endDate, which are set by the
''' last-week and last-month presets or by the two date edit boxes. The consultant comes from a
''' picker dialog or from the all-consultants check item. Every path ends by clicking
''' BarButtonItem4, which runs GetData and rebinds the grid. On load the grid is styled, the
''' last-week preset runs the first query, and only then is the check item's handler attached.
''' </summary>
Public Class Form1

    Dim startDate As Date
    Dim endDate As Date
    ''' <summary>
    ''' An empty value means no consultant filter, because the query's '{2}' = '' test then matches
    ''' every row.
    ''' </summary>
    Dim currentConsultant As String = String.Empty

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetDisplay()
        BarButtonItem2.PerformClick()
        AddHandler BarCheckItem1.CheckedChanged, AddressOf BarCheckItem1_CheckedChanged
    End Sub

    Private Sub SetDisplay()
        With Me.DataGridView1
            .DefaultCellStyle.Font = New Font("Calibri", 8.5F, FontStyle.Regular, GraphicsUnit.Point, 0)
            .DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText
            .DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
            .BorderStyle = BorderStyle.None

            .ReadOnly = True
            .AllowUserToDeleteRows = True
            .AllowUserToAddRows = False
            .AllowDrop = True
            .AutoResizeColumns()
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .MultiSelect = False
            .BackgroundColor = System.Drawing.Color.White
            .RowsDefaultCellStyle.BackColor = Color.White
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            .GridColor = Color.Gainsboro
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ' The explorer is typed as Object, so ShowDialog, SelectedUser and dispose are bound late
        ' and resolved at run time.
        Dim explorer As Object = SoldeTec.Application.Factory.GetUsersExplorer()
        explorer.ShowDialog()
        ' A cancelled or empty pick keeps the previous consultant, but the query below still
        ' reruns.
        If Not String.IsNullOrEmpty(CStr(explorer.SelectedUser)) Then
            currentConsultant = CStr(explorer.SelectedUser)
            RibbonPage1.Text = currentConsultant
        End If

        explorer.dispose()
        ' Unchecking does not run a query, since the check handler acts only when the item becomes
        ' checked.
        BarCheckItem1.Checked = False
        BarButtonItem4.PerformClick()


    End Sub

    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Try
            startDate = Date.Today


            ' Steps back to the latest Sunday, which is today if today is Sunday, then one more
            ' week. For a Wednesday this gives the Sunday ten days earlier, and endDate is the
            ' Saturday four days ago.
            Do While startDate.DayOfWeek <> DayOfWeek.Sunday
                startDate = startDate.AddDays(-1)
            Loop
            startDate = startDate.AddDays(-7)
            ' Setting EditValue raises EditValueChanged, which parses this text back into
            ' startDate with CDate.
            BarEditItem1.EditValue = startDate.ToString("dd MMM yyyy")

            endDate = startDate.AddDays(6)
            BarEditItem2.EditValue = endDate.ToString("dd MMM yyyy")
            BarButtonItem4.PerformClick()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick

        Try
            ' On 15 March, startDate becomes 1 February and endDate the last day of February. In
            ' January, AddMonths(-1) rolls back to December of the previous year.
            Dim firstOfMonth As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
            startDate = firstOfMonth.AddMonths(-1)

            BarEditItem1.EditValue = startDate.ToString("dd MMM yyyy")
            endDate = firstOfMonth.AddDays(-1)
            BarEditItem2.EditValue = endDate.ToString("dd MMM yyyy")
            BarButtonItem4.PerformClick()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Function GetData(consultant As String) As DataTable
        Dim startd As String = Me.startDate.ToString("yyyy-MM-dd")
        ' endDate holds midnight, so the time is pushed to 23:59:59 to include contracts that end
        ' during the last day.
        Dim endd As String = Me.endDate.ToString("yyyy-MM-ddT23:59:59")


        ' The consultant is matched as the whole username, and an empty value lists everyone. Quotes
        ' are doubled so the name can sit inside the SQL literal. Rows whose end date equals the
        ' fixed value are kept whatever the range.
        Dim qry As String = String.Format("SELECT Contracts2.CompanyName as ClientCompany,  Contracts2.DisplayName AS Client, Contracts2.Description AS Job, Contacts.DisplayName as Operative, 
                                    Contacts.ContactStatus,Contracts2.StartDate, Contracts2.EndDate, ChargeRate, PayRate,CandidateProvider as Agency, Contracts2.Username as Consultant, 
                                    OperativeId as ContactId 
                                    FROM Contracts2 INNER JOIN Contacts ON Contracts2.OperativeId = Contacts.ContactId
                                    where startdate>= '{0}' AND (endDate <= '{1}' OR endDate='1 jan 2000') AND contacts.descriptor=2 and Not Contacts.ContactStatus='gone perm' AND 
                                    (Contracts2.Username = '{2}' OR '{2}' = '') 
                                    order by CompanyName,StartDate", startd, endd, Replace(consultant, "'", "''"))
        Try
            Return SoldeTec.Application.DataService.DataServer.SQLQuery(qry)


        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

        ' This is reached only when the query throws, and callers treat Nothing as a failed load.
        Return Nothing
    End Function

    Private Sub BarEditItem1_EditValueChanged(sender As Object, e As EventArgs) Handles BarEditItem1.EditValueChanged
        ' CDate parses the "dd MMM yyyy" text using the current culture, so the time part is
        ' always midnight.
        startDate = CDate(BarEditItem1.EditValue)
    End Sub

    Private Sub BarEditItem2_EditValueChanged(sender As Object, e As EventArgs) Handles BarEditItem2.EditValueChanged
        endDate = CDate(BarEditItem2.EditValue)
    End Sub

    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        Dim results As DataTable = GetData(currentConsultant)
        Me.BindingSource1.DataSource = results
        Me.DataGridView1.DataSource = Me.BindingSource1
        ' A failed query has shown its message and left the grid without columns.
        If results Is Nothing Then Exit Sub
        With Me.DataGridView1
            ' The ID and rate columns stay in the bound table and are only hidden from view.
            .Columns("ContactId").Visible = False
            .Columns("ChargeRate").Visible = False
            .Columns("PayRate").Visible = False
        End With
    End Sub

    Private Sub BarCheckItem1_CheckedChanged(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Unchecking leaves the current filter in place until another consultant is chosen.
        If Me.BarCheckItem1.Checked Then
            currentConsultant = String.Empty
            Me.RibbonPage1.Text = "All Consultants"
            BarButtonItem4.PerformClick()
        End If
    End Sub
End Class
