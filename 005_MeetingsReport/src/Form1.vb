' Shows the meetings stored in DiaryTable (rows with Type 10), with their contact and company, for
' a date range and a consultant filter, in a read-only grid that permitted users can copy to the
' clipboard. Four fields carry state between handlers: startDate and endDate mirror the two date
' pickers, userSelection chooses active, suspended or all users, and user holds the SQL condition
' placed into the meeting query. The check items rebuild the user list and that condition through
' AddUsers, while picking a team or a single user rewrites the condition and runs the query at
' once through BarButtonItem1.PerformClick. Load prepares the user list and the grid; Shown fills
' the teams, sets the current week, then wires the check items and selects Active.
Imports System.ComponentModel
Imports DevExpress.XtraBars

Public Class Form1

    Private startDate As Date
    Private endDate As Date
    ''' <summary>
    ''' 0 lists active users, 1 suspended users, 2 every user; AddUsers reads it to choose which
    ''' rows enter the list and the condition.
    ''' </summary>
    Private userSelection As Integer = 0
    ''' <summary>
    ''' SQL condition appended after AND in the meeting query; while it is empty,
    ''' BarButtonItem1_ItemClick runs no query.
    ''' </summary>
    Private user As String = String.Empty

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs with userSelection still 0, so the first list holds active users. AddUsers also
        ' attaches the user box handler, so that handler is first wired here.
        AddUsers()
        ' SetGrid sets ClipboardCopyMode to Disable, so it must run before the permission checks
        ' below, or it would undo the mode they enable.
        SetGrid()

        If SoldeTec.Application.Settings.IsManager Then
            Me.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Else

            If SoldeTec.Application.Settings.AllowExportToClipboard Then
                Me.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            End If

        End If
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' With no Teams table, or an empty one, the team box stays disabled and its handler is
        ' never attached.
        If SoldeTec.Application.CustomTables.Tables.Contains("Teams") = False Then
            Me.BarEditItem1.Enabled = False
        Else
            If SoldeTec.Application.CustomTables.Tables("Teams").Rows.Count = 0 Then
                Me.BarEditItem1.Enabled = False
            Else

                'populate team combobox
                Dim dv As DataView = New DataView(SoldeTec.Application.CustomTables.Tables("Teams"))
                dv.Sort = "TeamName ASC"

                For Each dr As DataRowView In dv
                    CType(Me.BarEditItem1.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Add(dr("TeamName").ToString)
                Next

                dv.Dispose()

                ' Attached only after the items are added, so filling the box cannot start a
                ' query.
                AddHandler Me.BarEditItem1.EditValueChanged, AddressOf BarEditItem1_EditValueChanged

            End If
        End If

        'set dates to this week
        ThisWeek()

        ' The check items are wired after ThisWeek, so the dates are set before any filter handler
        ' runs.
        AddHandler Me.BarCheckItem1.CheckedChanged, AddressOf BarCheckItem1_CheckedChanged
        AddHandler Me.BarCheckItem2.CheckedChanged, AddressOf BarCheckItem2_CheckedChanged
        AddHandler Me.BarCheckItem3.CheckedChanged, AddressOf BarCheckItem3_CheckedChanged

        ' Set after the handlers are attached, so the Active handler runs whenever this changes
        ' the value.
        Me.BarCheckItem2.Checked = True

    End Sub

    ''' <summary>
    ''' Clipboard copying starts disabled here; Load turns it back on only for managers or when
    ''' export is allowed.
    ''' </summary>
    Private Sub SetGrid()
        With Me.DataGridView1
            .AllowUserToAddRows = False
            .ReadOnly = True
            .BorderStyle = BorderStyle.None
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ColumnHeadersDefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersDefaultCellStyle.ForeColor = Color.DimGray
            .RowHeadersDefaultCellStyle.BackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            .DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            .BackgroundColor = Color.White
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
            .RowsDefaultCellStyle.BackColor = Color.FromArgb(225, 229, 249)

            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            .GridColor = Color.Gainsboro
        End With
    End Sub

    Public Sub ThisWeek()

        Try
            Dim offset As Integer

            ' The offset moves back to the Monday of the current week. For example, on a Thursday
            ' the offset is -3, so if today is the 10th, startDate is Monday the 7th and endDate
            ' is Sunday the 13th.
            Select Case DateTime.Today.DayOfWeek

                Case DayOfWeek.Monday
                    offset = 0
                Case DayOfWeek.Tuesday
                    offset = -1
                Case DayOfWeek.Wednesday
                    offset = -2
                Case DayOfWeek.Thursday
                    offset = -3
                Case DayOfWeek.Friday
                    offset = -4
                Case DayOfWeek.Saturday
                    offset = -5
                Case DayOfWeek.Sunday
                    offset = -6
            End Select

            startDate = DateTime.Today.AddDays(offset)
            endDate = startDate.AddDays(+6)

            ' Setting the pickers also raises their EditValueChanged handlers, which write the
            ' same values back into startDate and endDate.
            Me.BarEditItem3.EditValue = startDate
            Me.BarEditItem4.EditValue = endDate

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub BarEditItem1_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Quotes in the team name are doubled so that it stays within the SQL string literal.
        Dim sqlCommand As String = (String.Format("SELECT Users.UserName FROM Teams INNER JOIN Users ON Teams.TeamId = Users.TeamId WHERE (Teams.TeamName = '{0}')", Replace(CStr(Me.BarEditItem1.EditValue), "'", "''")))

        Dim dt As DataTable = Nothing
        Dim sb As New System.Text.StringBuilder

        Try

            Cursor.Current = Cursors.WaitCursor
            dt = SoldeTec.Application.DataService.DataServer.SQLQuery(sqlCommand)

            ' When the team has no users, the previous condition is kept and no query runs.
            If dt.Rows.Count = 0 Then Exit Sub

            sb.Append("(")
            For Each dr As DataRow In dt.Rows
                sb.Append("DiaryTable.Username = '" & dr(0).ToString.Replace("'", "''") & "' OR ")
            Next
            ' Removes the trailing "OR " and leaves a space before the bracket. For users A and B
            ' the result is "(DiaryTable.Username = 'A' OR DiaryTable.Username = 'B' )".
            sb.Length -= 3
            sb.Append(")")

            user = sb.ToString

            ' Runs the meeting query at once with the team condition.
            Me.BarButtonItem1.PerformClick()
            ' Clearing the user box raises its handler, which exits on an empty value and so does
            ' not replace the team condition.
            Me.BarEditItem2.EditValue = String.Empty

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            If Not dt Is Nothing Then dt.Dispose()
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub BarCheckItem1_CheckedChanged(sender As Object, e As ItemClickEventArgs)

        If Me.BarCheckItem1.Checked = True Then
            Me.BarEditItem2.EditValue = String.Empty
            ' AddUsers rebuilds user from userSelection, so with 2 the result is the same Like '%'
            ' condition, which matches any non-null username.
            user = "DiaryTable.Username Like '%'"
            userSelection = 2
            AddUsers()
            ' When the team handler is attached, clearing the box raises it; it leaves user
            ' unchanged whenever its lookup returns no rows.
            Me.BarEditItem1.EditValue = String.Empty
        ElseIf Not Me.BarCheckItem3.Checked Then
            ' Unchecking this item by itself (not by checking Suspended) falls back to Active, so one
            ' consultant filter always applies.
            Me.BarCheckItem2.Checked = True
        End If

    End Sub

    Private Sub BarEditItem2_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Also stops the handler from running when other code clears the box.
        If String.IsNullOrWhiteSpace(Me.BarEditItem2.EditValue) Then Exit Sub
        Me.BarEditItem1.EditValue = String.Empty
        ' Filters on a single consultant; the team box is cleared just before, so the two choices
        ' never appear together.
        user = String.Format("DiaryTable.Username = '{0}'", Replace(CStr(Me.BarEditItem2.EditValue), "'", "''"))
        Me.BarButtonItem1.PerformClick()

    End Sub

    Private Sub BarCheckItem2_CheckedChanged(sender As Object, e As ItemClickEventArgs)

        If Me.BarCheckItem2.Checked = True Then
            userSelection = 0
            ' AddUsers, called next, replaces this with the list of active usernames, which
            ' becomes the condition in use.
            user = "(suspended Is null OR suspended ='false')"
            AddUsers()
            Me.BarEditItem1.EditValue = String.Empty
        End If

    End Sub

    Private Sub BarCheckItem3_CheckedChanged(sender As Object, e As ItemClickEventArgs)

        If Me.BarCheckItem3.Checked = True Then
            user = "suspended ='true'"
            userSelection = 1
            AddUsers()
            Me.BarEditItem1.EditValue = String.Empty
        End If

    End Sub

    Private Sub BarEditItem3_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarEditItem3.EditValueChanged
        ' The query reads only these fields, so each picker change has to be copied here.
        startDate = Me.BarEditItem3.EditValue
    End Sub

    Private Sub BarEditItem4_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarEditItem4.EditValueChanged
        endDate = Me.BarEditItem4.EditValue
    End Sub

    Private Sub AddUsers()

        ' Detached while the items are rebuilt so that changes to the box do not start a
        ' single-user query; it is attached again at the end.
        RemoveHandler Me.BarEditItem2.EditValueChanged, AddressOf BarEditItem2_EditValueChanged
        Dim sb As New System.Text.StringBuilder

        Try
            ' The view is sorted, so both the combo items and the condition follow username order.
            Dim dv As New DataView(SoldeTec.Application.CustomTables.Tables("Users"))
            dv.Sort = "Username ASC"

            CType(Me.BarEditItem2.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Clear()

            For Each drv As DataRowView In dv

                ' Case 0 skips suspended users and case 1 skips those not suspended; case 2 keeps
                ' every row and adds nothing to the condition.
                Select Case userSelection

                    Case 0
                        If CBool(drv("Suspended")) = True Then Continue For
                        sb.Append(String.Format("DiaryTable.Username = '{0}' OR ", drv("Username").ToString.Trim.Replace("'", "''")))

                    Case 1
                        If CBool(drv("Suspended")) = False Then Continue For
                        sb.Append(String.Format("DiaryTable.Username = '{0}' OR ", drv("Username").ToString.Trim.Replace("'", "''")))

                    Case 2


                End Select

                ' Every row that passes the case above goes into the user box, trimmed.
                CType(Me.BarEditItem2.Edit, DevExpress.XtraEditors.Repository.RepositoryItemComboBox).Items.Add(drv("Username").ToString.Trim)

            Next

            If userSelection < 2 Then
                ' This drops the trailing " OR " (4 characters) left after the last user. With no
                ' such user, the filter matches no meeting.
                If sb.Length = 0 Then sb.Append("1 = 0 OR ")
                sb.Length -= 4
                ' For active users A and B this gives "(DiaryTable.Username = 'A' OR
                ' DiaryTable.Username = 'B')".
                user = "(" & sb.ToString & ")"
            Else
                user = "DiaryTable.Username Like '%'"

            End If

            dv.Dispose()

            AddHandler Me.BarEditItem2.EditValueChanged, AddressOf BarEditItem2_EditValueChanged

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick

        If String.IsNullOrEmpty(user) Then Exit Sub
        If startDate > endDate Then
            MessageBox.Show("Start date is greater than the end date")
            Exit Sub
        End If

        Dim dt As DataTable = Nothing
        ' The fixed yyyy-MM-dd format keeps the SQL date literal independent of the regional
        ' short-date setting. The end date runs to the end of its day, so its meetings are listed.
        Dim strStartDate As String = startDate.ToString("yyyy-MM-dd")
        Dim strEndDate As String = endDate.ToString("yyyy-MM-dd 23:59:59")
        ' The date bounds are inclusive, the condition in user is added after AND, and the newest
        ' meetings come first.
        Dim sqlCommand As String = (String.Format("Select Contacts.Company, Contacts.DisplayName as Contact, ItemDate as 'Meeting Date', Text, DiaryTable.Username as Consultant from DiaryTable INNER JOIN  Contacts ON DiaryTable.ContactId = Contacts.ContactId where DiaryTable.Type=10 AND ItemDate>= '{0}' AND ItemDate<='{1}' AND {2} order by ItemDate Desc", strStartDate, strEndDate, user))

        Try

            Cursor.Current = Cursors.WaitCursor
            dt = SoldeTec.Application.DataService.DataServer.SQLQuery(sqlCommand)

            ' Grid columns are generated from the result, so their names come from the SQL
            ' aliases; renaming an alias makes the width lookups below fail, and the Catch then
            ' shows the error.
            BindingSource1.DataSource = dt
            Me.DataGridView1.DataSource = BindingSource1

            With Me.DataGridView1
                .Columns("Meeting Date").Width = 120
                .Columns("Contact").Width = 120
                .Columns("Text").Width = 150
                .Columns("Company").Width = 150
                .Columns("Consultant").Width = 120
            End With

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub Form1_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Cancel is set back to False at the end, so the form still closes after the handlers are
        ' detached.
        e.Cancel = True
        RemoveHandler Me.BarCheckItem1.CheckedChanged, AddressOf BarCheckItem1_CheckedChanged
        RemoveHandler Me.BarCheckItem2.CheckedChanged, AddressOf BarCheckItem2_CheckedChanged
        RemoveHandler Me.BarCheckItem3.CheckedChanged, AddressOf BarCheckItem3_CheckedChanged
        RemoveHandler Me.BarEditItem2.EditValueChanged, AddressOf BarEditItem2_EditValueChanged
        RemoveHandler Me.BarEditItem3.EditValueChanged, AddressOf BarEditItem3_EditValueChanged

        e.Cancel = False

    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem3.ItemClick


        If Me.DataGridView1.Rows.Count = 0 Then Exit Sub

        ' The copy mode set in Load stands for the user's export permission.
        If Me.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable Then
            MessageBox.Show("You do not have permission to export to the Clipboard")
            Exit Sub
        End If

        ' GetClipboardContent copies only selected cells, so the whole grid is selected, copied
        ' with its header text, and the selection is then cleared.
        Me.DataGridView1.SelectAll()
        Clipboard.SetDataObject(Me.DataGridView1.GetClipboardContent())
        Me.DataGridView1.ClearSelection()

        MessageBox.Show("Copied to Clipboard")

    End Sub

End Class
