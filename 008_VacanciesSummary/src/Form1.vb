' Shows a grid of vacancies for a date range, filtered by consultant and open/closed status, plus
' placement options when Settings holds Id 197. On load the form picks the report object, fills
' the consultant list, fetches data through BarButtonItem1's handler and only then attaches the
' date and placement handlers, so the initial values trigger no clearing or reload. Consultant and
' status changes only rebuild BindingSource1's filter through SetFilter. Date changes clear the
' listing and placement changes refetch it. Every handler shares the late-bound results object.
Option Explicit On
Imports DevExpress.XtraBars

Public Class Form1
    ''' <summary>
    ''' Left untyped so it can hold either TaldalioReport or Report; its members are resolved at run
    ''' time, so a misspelt member fails only when called.
    ''' </summary>
    Private results
    ''' <summary>
    ''' Consultant name prefix used by SetFilter; an empty value means every consultant matches.
    ''' </summary>
    Private consultant As String = ""
    ''' <summary>
    ''' Set once during load and used later to choose the column layout and whether placement
    ''' options are pushed to the report.
    ''' </summary>
    Dim IsTaldalio As Boolean = False

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        AddUsers()

        With DataGridView1
            .EnableHeadersVisualStyles = False
            .RowHeadersDefaultCellStyle.BackColor = Color.WhiteSmoke
            .RowHeadersVisible = True
            .ColumnHeadersDefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.Color.DimGray
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AutoResizeColumns()
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .RowsDefaultCellStyle.BackColor = Color.White
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            .GridColor = Color.Gainsboro
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        End With

        'Taldalio extra columns
        Dim settingsRows() As DataRow = DirectCast(SoldeTec.Application.CustomTables, DataSet).Tables("Settings").Select()
        ' Any Settings row with Id 197 switches the form to TaldalioReport and the placement
        ' filters. Otherwise the Definitions group stays and the Placements group is hidden.
        If settingsRows.Count(Function(p) p.Item("Id") = 197) > 0 Then
            IsTaldalio = True
        End If
        If IsTaldalio Then
            ' Takes the placement check states at construction; BarButtonItem1's handler copies
            ' them again before each fetch.
            results = New TaldalioReport(BarCheckItem4.Checked, BarCheckItem5.Checked)
            RibbonPageGroup4.Visible = False
        Else
            RibbonPageGroup6.Visible = False
            results = New Report()
        End If

        AddHandler BarCheckItem1.CheckedChanged, AddressOf Me.BarCheckItem1_CheckedChanged 'allow programmatic setting without reload

        ' StartReport and EndReport are read straight after SetDates, so ReportDate must be set
        ' first.
        results.ReportDate = Date.Today
        results.SetDates()

        ' The date handlers are not attached yet, so these assignments do not clear the listing.
        BarEditItem2.EditValue = results.StartReport
        BarEditItem3.EditValue = results.EndReport
        ' Runs BarButtonItem1's handler to fetch data and bind the grid.
        BarButtonItem1.PerformClick()
        BindingSource1.DataSource = results.ResultsListing
        DataGridView1.DataSource = BindingSource1

        ' Columns are looked up by name, so this must follow binding, once the grid holds the data
        ' source's columns.
        SetColumns()
        BindingSource1.Filter = SetFilter()

        ' Attached last, so the assignments made during load do not fire these handlers.
        AddHandler BarEditItem2.EditValueChanged, AddressOf Me.BarEditItem2_EditValueChanged
        AddHandler BarEditItem3.EditValueChanged, AddressOf Me.BarEditItem3_EditValueChanged
        AddHandler BarCheckItem4.CheckedChanged, AddressOf Me.BarCheckItem4_CheckedChanged
        ' Both placement checks share one handler, which refetches.
        AddHandler BarCheckItem5.CheckedChanged, AddressOf Me.BarCheckItem4_CheckedChanged
    End Sub

    ''' <summary>
    ''' Fixes widths, formats and headers for the grid's columns by name; a missing name throws and
    ''' skips the rest of the setup, though the sort still applies.
    ''' </summary>
    Private Sub SetColumns()

        Dim format_Date As New DataGridViewCellStyle()
        ' Day, abbreviated month name and four-digit year.
        format_Date.Format = "dd MMM yyyy"
        Try
            With DataGridView1
                .Columns.Item("JobNumber").Visible = False
                'set column widths
                .Columns.Item("Fee(%)").Width = 70
                ' Salary, interview and CV columns are formatted only in the non-Taldalio layout.
                If Not IsTaldalio Then
                    .Columns.Item("FirstInterviews").Width = 70
                    .Columns.Item("CVsSent").Width = 80
                    .Columns.Item("CVsSent").HeaderText = "CVs Sent"
                    'set currency format
                    .Columns.Item("Salary").DefaultCellStyle.Format = "c"
                    .Columns.Item("SalaryRangeLow").DefaultCellStyle.Format = "c"
                    .Columns.Item("SalaryRangeHigh").DefaultCellStyle.Format = "c"
                End If
                .Columns.Item("RegDate").DefaultCellStyle = format_Date
                .Columns.Item("RegDate").Width = 85
                .Columns.Item("RegDate").HeaderText = "Job Date"


                .Columns.Item("FeeAmount").DefaultCellStyle.Format = "c"
                .Columns.Item("InvoiceTotal").DefaultCellStyle.Format = "c"

            End With
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        ' Outside the Try, so the Consultant sort is applied even if a column lookup fails.
        BindingSource1.Sort = "Consultant ASC"
    End Sub

    Private Sub BarEditItem2_EditValueChanged(sender As System.Object, e As System.EventArgs)
        results.StartReport = BarEditItem2.EditValue
        ' The grid is left without data until the listing is fetched again.
        results.ResultsListing.Clear()
    End Sub

    Private Sub BarEditItem3_EditValueChanged(sender As System.Object, e As System.EventArgs)
        results.EndReport = BarEditItem3.EditValue
        results.ResultsListing.Clear()
        ' Rebinds the cleared listing and reapplies the filter, so the grid shows no rows until
        ' the next fetch.
        BindingSource1.DataSource = results.ResultsListing()
        BindingSource1.Filter = SetFilter()
        DataGridView1.DataSource = BindingSource1
    End Sub

    ''' <summary>
    ''' Builds a RowFilter expression and also clears the current filter as a side effect.
    ''' </summary>
    Private Function SetFilter() As String
        BindingSource1.RemoveFilter()
        Dim consultantFilter As String
        If String.IsNullOrEmpty(consultant) Then
            consultantFilter = "Consultant Like '*'"
        Else
            ' Prefix match with single quotes doubled; a consultant of "ab" gives "Consultant Like
            ' 'ab*'".
            consultantFilter = String.Format("Consultant Like '{0}*'", consultant.Trim().Replace("'", "''"))
        End If

        Dim Finalfilter As String
        ' If both status checks are on, or both off, no status clause is added; only one checked
        ' gives Status='Open' or Status='Closed'.
        If (BarCheckItem2.Checked = BarCheckItem3.Checked) Then
            Finalfilter = consultantFilter
        Else
            'add status filter
            If BarCheckItem2.Checked = True Then
                Finalfilter = consultantFilter & " AND Status='Open'"
            ElseIf BarCheckItem3.Checked = True Then
                Finalfilter = consultantFilter & " AND Status='Closed'"
            Else
                Finalfilter = consultantFilter
            End If
        End If
        Return Finalfilter
    End Function

    Private Sub BarButtonItem2_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        ' Only managers can copy; the message is shown even when nothing was selected to copy.
        If SoldeTec.Application.Settings.IsManager Then
            Dim grid = DataGridView1.GetClipboardContent
            If Not grid Is Nothing Then
                ' The grid's copy mode always includes header text, so the pasted block carries
                ' column titles.
                Clipboard.SetDataObject(grid)
            End If
            MessageBox.Show("Copied to Clipboard - please paste into Excel")
        End If

    End Sub

    ''' <summary>
    ''' Fills the consultant combo with the trimmed usernames of users who are not suspended, in
    ''' username order. Any row error shows a message and stops adding further names.
    ''' </summary>
    Private Sub AddUsers()
        Dim dv As DataView
        Try
            dv = New DataView(DirectCast(SoldeTec.Application.CustomTables, DataSet).Tables("Users"))
            dv.Sort = "Username ASC"
            For Each drv As DataRowView In dv
                If Not CBool(drv("Suspended")) Then
                    CType(BarEditItem1.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Add(drv.Item("Username").ToString.Trim)
                End If
            Next
            dv.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub OnPeriodSelected()

        ' Stops on an inverted range; otherwise setting the two edit values fires their handlers
        ' once they are attached.
        If results.StartReport > results.EndReport Then
            MessageBox.Show("The Start date is later than the End date")
            Exit Sub
        End If

        BarEditItem2.EditValue = results.ReportStart
        BarEditItem3.EditValue = results.ReportEnd
    End Sub

    Private Sub BarEditItem1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles BarEditItem1.EditValueChanged
        ' BarCheckItem1's handler acts only when the box is checked, so unchecking it here does
        ' not reset the consultant. The empty value that All Consultants sets leaves it checked.
        If Not String.IsNullOrEmpty(BarEditItem1.EditValue) Then BarCheckItem1.Checked = False
        ' An empty value clears the consultant filter, so SetFilter matches everyone.
        consultant = BarEditItem1.EditValue
        BindingSource1.Filter = SetFilter()
    End Sub

    Private Sub BarCheckItem1_CheckedChanged(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If BarCheckItem1.Checked Then
            consultant = ""
            ' Setting the combo to empty fires its handler, which applies the filter as well.
            BarEditItem1.EditValue = String.Empty
            BindingSource1.Filter = SetFilter()
        End If
    End Sub

    Private Sub DataGridView1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles DataGridView1.DoubleClick
        Try
            If Me.DataGridView1.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            ' The grid is bound to BindingSource1, so the selected row index is also its position
            ' there.
            Dim irow As Integer = DataGridView1.SelectedRows(0).Index
            ' JobNumber is hidden but still read here. Any failure while opening the vacancy is
            ' ignored.
            SoldeTec.Application.Factory.ShowVacancy(BindingSource1.Item(irow)("JobNumber").ToString, BindingSource1.Item(irow)("Company").ToString)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        If IsTaldalio Then
            ' Placement flags are copied before every fetch because TaldalioReport only took them
            ' at construction.
            With CType(results, TaldalioReport)
                .withPlacements = BarCheckItem4.Checked
                .withoutPlacements = BarCheckItem5.Checked
            End With
        End If
        results.GetVacancyData()
        BindingSource1.DataSource = results.ResultsListing
        BindingSource1.Filter = SetFilter()
        DataGridView1.DataSource = BindingSource1
        ' The count is taken after filtering, so it reflects only the rows shown.
        SoldeTec.Application.ShowStatus(Me, BindingSource1.Count.ToString & " Vacancies selected")
    End Sub

    Private Sub DataGridView1_DataError(sender As System.Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Stops the grid's default error dialog and shows the exception text instead.
        e.Cancel = True
        MessageBox.Show(e.Exception.ToString)
    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        ' Modal dialog, disposed as soon as it closes.
        Dim definitions As New Definitions
        definitions.ShowDialog()
        definitions.Dispose()
    End Sub

    Private Sub CheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BarCheckItem2.CheckedChanged, BarCheckItem3.CheckedChanged
        ' Status checks only refilter the loaded rows and never refetch.
        BindingSource1.Filter = SetFilter()

    End Sub

    'Hide the '0' values and change the '[currency]0.00' to empty string
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
                        Handles DataGridView1.CellFormatting

        ' Skips header cells (row index -1), column 17 and blank values. Only the exact strings
        ' "0" and "£0.00" become empty, so a value such as "0.0" is still shown.
        If (e.RowIndex <> -1 AndAlso _
           e.ColumnIndex <> 17 AndAlso _
           Not String.IsNullOrWhiteSpace(e.Value.ToString())) Then


            ' Leave empty if value is zero.
            If String.Equals(e.Value.ToString, "0") Then
                e.Value = ""

                ' Leave empty if it's the default text
            ElseIf String.Equals(e.Value.ToString, "£0.00") Then
                e.Value = ""
            End If

        End If


    End Sub

    Private Sub BarCheckItem4_CheckedChanged(sender As Object, e As ItemClickEventArgs)
        ' Refetches through BarButtonItem1, which pushes both placement checks to the report.
        BarButtonItem1.PerformClick()
    End Sub

    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Detaches the handlers added during load and ends with Cancel False, so the close goes
        ' ahead.
        e.Cancel = True
        RemoveHandler BarCheckItem4.CheckedChanged, AddressOf Me.BarCheckItem4_CheckedChanged
        RemoveHandler BarCheckItem5.CheckedChanged, AddressOf Me.BarCheckItem4_CheckedChanged
        RemoveHandler BarCheckItem1.CheckedChanged, AddressOf Me.BarCheckItem1_CheckedChanged 'allow programmatic setting without reload

        RemoveHandler BarEditItem2.EditValueChanged, AddressOf Me.BarEditItem2_EditValueChanged
        RemoveHandler BarEditItem3.EditValueChanged, AddressOf Me.BarEditItem3_EditValueChanged
        e.Cancel = False
    End Sub
End Class
