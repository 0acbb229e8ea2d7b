' Shows and edits one contract's weekly operative time records, bound to the shared dataset's
' OperativesTime table through BindingSource1, which is filtered to the contract and the displayed
' week ending. The constructor captures the dataset, the parent and the controller. Load saves
' pending edits, builds the Word and Excel template menus, finds the contract row, merges that
' week's rows from the server, binds the grid, subscribes to the controller and, if the week is
' empty, calls NewWeek, which carries each operative's current record forward through
' CopyForward2. A date change from the controller re-filters the grid and repeats NewWeek. Option
' Compare Text makes every = and <> string comparison in this file case-insensitive, including the
' drop codes and column type names.
Option Compare Text

''' <summary>
''' Subscriptions made in Load are removed on Disposed, and the fields below hold the state the
''' handlers share, so Load must have completed for most handlers to find drContract and a bound
''' grid.
''' </summary>
Public Class ListOperatives

    ''' <summary>
    ''' Holds every template whose name does not end in .doc; Load fills it and ToolStripButton2
    ''' shows it, and its items route to OnExcelFileSelected, while .doc templates go to
    ''' ContextMenu2 and OnFileSelected.
    ''' </summary>
    Private WithEvents ContextMenu1 As New ContextMenu
    Private dvOperatives As DataView
    ''' <summary>
    ''' The Contracts2 row for contractId, found in Load; NewWeek, Endedit, the drag-drop handler
    ''' and the Excel reports read it, so it stays Nothing if Load stopped at "Contract not found".
    ''' </summary>
    Private drContract As DataRow
    Private alTemplateList As New ArrayList
    ''' <summary>
    ''' Key of the Contracts2 row and the ContractId value used in every OperativesTime filter and
    ''' new row in this form.
    ''' </summary>
    Private contractId As String
    Private currentUser As String
    ''' <summary>
    ''' Mirrors the contract's CurrentWeekEnd column, read in Load and overwritten by NewWeek with
    ''' the displayed week.
    ''' </summary>
    Private currentWeekEnd As Date
    ''' <summary>
    ''' The week on display, always stored as a date with no time part; it is set by the constructor
    ''' and OnDateSelected, and it drives every filter, query, new row and report date.
    ''' </summary>
    Private weekEnding As Date
    Private alGrid As New ArrayList
    Private parentObject As ControlMain
    Private jobDescription As String
    Private coName As String
    Private PrintObj As PrintForm
    ''' <summary>
    ''' Distinct OperativeIds that had any OperativesTime row on the server for this contract when
    ''' Load ran; it is built only once, so CopyForward2 does not carry forward an operative added
    ''' after the form opened.
    ''' </summary>
    Private operativesList As List(Of String)
    ''' <summary>
    ''' Declared as Object, so calls such as EditStart, Save, FindContact and CreateLog are resolved
    ''' at run time through late binding.
    ''' </summary>
    Private Datasource As Object
    ''' <summary>
    ''' The dataset returned by the data object; this form merges server rows into it and edits its
    ''' OperativesTime, Contracts2 and Availability tables in place.
    ''' </summary>
    Private dsData As DataSet
    Private Controller As CFController
    ''' <summary>
    ''' Word automation objects set by ShowAssignmentForm; the instance is left open and visible
    ''' after the fields are filled.
    ''' </summary>
    Private wrdApp As Word2000.Application
    Private wrdDoc As Word2000.Document
    Private wrdSelection As Word2000.Selection

    ''' <summary>
    ''' Only stores state: event subscriptions and data loading wait for Load. dt.Date drops the
    ''' time part so string-formatted date filters match stored week endings.
    ''' </summary>
    Public Sub New(ByVal Id As String, ByVal dt As Date, ByRef cfc As CFController)

        Me.InitializeComponent()
        'Take a copy of the current data
        Datasource = SoldeTec.Application.ActiveDocument.DataObject
        dsData = Datasource.GetDataset()
        Datasource.EditStart(Me)
        parentObject = Datasource.ParentObject
        Controller = cfc
        contractId = Id  'this is a contract id
        weekEnding = dt.Date
    End Sub

    ''' <summary>
    ''' Detaches what Load attached; if Load exited early none of these were added, and removing a
    ''' delegate that was never added has no effect.
    ''' </summary>
    Private Sub ListOperatives_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Controller.OnDateChanged, AddressOf OnDateSelected
        RemoveHandler Controller.OnOperativesInput, AddressOf OnOperativesInput
        RemoveHandler Controller.OnSaveData, AddressOf Endedit
        RemoveHandler dsData.Tables("OperativesTime").ColumnChanged, AddressOf OnColumnChanged
    End Sub

    Private Sub ListOperatives_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Cursor.Current = Cursors.WaitCursor

            'Save any cached changes to the data, not on a form level
            If dsData.HasChanges Then
                Datasource.EndEdits()
                Datasource.Save()
            End If

            'get the search template files and create the menu
            alTemplateList = SoldeTec.Application.DataService.DataFiles.GetTemplatesList("ControlForms")
            If Not alTemplateList Is Nothing Then
                For Each file As String In alTemplateList
                    If file.ToLower.EndsWith(".doc") Then
                        ContextMenu2.MenuItems.Add(file, New EventHandler(AddressOf OnFileSelected))
                    Else
                        ContextMenu1.MenuItems.Add(file, New EventHandler(AddressOf OnExcelFileSelected))
                    End If
                Next
            End If

            ' Rows.Find requires a primary key on Contracts2; when nothing is found, Load returns
            ' before binding the grid or attaching any handler.
            drContract = dsData.Tables("Contracts2").Rows.Find(contractId)
            If drContract Is Nothing Then

                MessageBox.Show("Contract not found")
                Exit Sub
            End If

            jobDescription = drContract("Description").ToString
            coName = drContract("CompanyName").ToString
            ' A contract without a CurrentWeekEnd gets the week before the displayed one, so a
            ' weekEnding of 14 Mar stores 7 Mar; NewWeek may replace it with weekEnding below.
            If drContract.IsNull("CurrentWeekEnd") Then
                drContract("CurrentWeekEnd") = weekEnding.AddDays(-7)
            End If
            currentWeekEnd = drContract("CurrentWeekEnd")
            ' GetOperatives returns Nothing when the contract has no OperativesTime rows on the
            ' server, and Load then stops with the grid unbound and no controller handlers
            ' attached.
            operativesList = GetOperatives(drContract("ContractId").ToString)
            If operativesList Is Nothing Then
                SoldeTec.Application.ShowStatus(Me, "There are no Operatives for this contract")
                Exit Sub
            End If

            'Load the OperativesTime records for the current week ending date
            Dim strDt As String = weekEnding.ToString("dd MMM yyyy")
            Dim dtOperTime As DataTable = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format("Select * from OperativesTime Where ContractId='{0}' and WeekEnding='{1}'", SqlText(contractId), strDt))
            dtOperTime.TableName = "OperativesTime"
            ' Renaming the result to OperativesTime makes Merge target the existing table; an
            ' empty result is not merged, and the temporary table is disposed either way.
            If dtOperTime.Rows.Count > 0 Then
                dsData.Merge(dtOperTime)
            End If
            dtOperTime.Dispose()

            'Now the datasource is not a DataView, but the dataview will be created by the BindingSource
            BindingSource1.DataSource = dsData
            BindingSource1.DataMember = "OperativesTime"
            BindingSource1.Filter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, weekEnding.ToString("dd MMM yyyy"))
            ToolStripLabel1.Text = jobDescription & " at " & coName & ".   Week Ending " & weekEnding.ToString("ddd dd MMM yyyy")
            DataGridView1.DataSource = BindingSource1
            AddHandler dsData.Tables("OperativesTime").ColumnChanged, AddressOf OnColumnChanged

            'add controller event handling
            AddHandler Controller.OnDateChanged, AddressOf OnDateSelected
            AddHandler Controller.OnOperativesInput, AddressOf OnOperativesInput
            AddHandler Controller.OnSaveData, AddressOf Endedit

            ' An empty week is filled by NewWeek before SetColumns runs; SetColumns addresses
            ' columns by name, and any failure there lands in the Catch below as a message box.
            If BindingSource1.Count = 0 Then
                NewWeek()
            End If
            SetColumns()

            AddHandler DataGridView1.CurrentCellDirtyStateChanged, AddressOf DataGridView1_CurrentCellDirtyStateChanged

        Catch socketEx As Net.Sockets.SocketException
            MessageBox.Show("Data Service not available")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Doubles single quotes for a SQL string literal, so O'Neil becomes O''Neil; Nothing becomes
    ''' an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns OperativeIds in order of first appearance with duplicates dropped, so rows A, B, A
    ''' give [A, B]; it returns Nothing rather than an empty list when no rows come back, and Load
    ''' tests for that.
    ''' </summary>
    Private Function GetOperatives(ByVal contractId As String) As List(Of String)
        Dim sSQL As String = "Select OperativeId from OperativesTime Where ContractId ='{0}'"
        Dim dtRes As DataTable = SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format(sSQL, SqlText(contractId)))
        If dtRes.Rows.Count = 0 Then
            Return Nothing
        Else
            Dim ids As New List(Of String)
            For Each dr As DataRow In dtRes.Rows
                ' List.Contains is a linear scan, so the dedupe is quadratic in the number of
                ' returned rows.
                If ids.Contains(dr(0).ToString) Then
                    'do nothing
                Else
                    ids.Add(dr(0).ToString)
                End If
            Next
            Return ids
        End If


    End Function

    Private Sub SetColumns()
        Dim currencyFormatter As New DataGridViewCellStyle
        ' The "c" format follows the current culture's currency; the hours columns use "f2", two
        ' fixed decimals, so 7.5 shows as 7.50.
        currencyFormatter.Format = "c"
        With DataGridView1
            .AutoResizeColumns()
            .MultiSelect = True
            .AutoGenerateColumns = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .Columns("OperativeName").DisplayIndex = 0
            .Columns("OperativeName").Visible = True
            .Columns("JobTitle").DisplayIndex = 1
            .Columns("JobTitle").Visible = True
            ' Only name, title and hours get explicit display positions 0, 1 and 3; the other
            ' columns keep their generated order around them.
            .Columns("HoursOfWork").DisplayIndex = 3
            .Columns("HoursOfWork").DefaultCellStyle.Format = "f2"
            .Columns("HoursOfWork").Visible = True
            .Columns("Mon").Visible = True
            .Columns("Tue").Visible = True
            .Columns("Wed").Visible = True
            .Columns("Thu").Visible = True
            .Columns("Fri").Visible = True
            .Columns("Sat").Visible = True
            .Columns("Sun").Visible = True
            .Columns("MonHours").Visible = False
            .Columns("TueHours").Visible = False
            .Columns("WedHours").Visible = False
            .Columns("ThuHours").Visible = False
            .Columns("FriHours").Visible = False
            .Columns("SatHours").Visible = False
            .Columns("SunHours").Visible = False
            .Columns("BasicHours").Visible = True
            .Columns("BasicHours").DefaultCellStyle.Format = "f2"
            .Columns("OT1Hours").DefaultCellStyle.Format = "f2"
            .Columns("OT2Hours").DefaultCellStyle.Format = "f2"
            .Columns("OT3Hours").DefaultCellStyle.Format = "f2"
            .Columns("TimeSheetNo").Visible = True
            .Columns("PayrollNo").Visible = False
            .Columns("OperativeId").Visible = False
            .Columns("ContractId").Visible = False
            .Columns("WeekEnding").Visible = False
            .Columns("Notes").Visible = False
            .Columns("PAYE").Visible = False
            If dsData.Tables("OperativesTime").Columns.Contains("PaymentMade") Then
                .Columns("PaymentMade").Visible = True
            End If
            .Columns("BasicPay").Visible = True
            .Columns("BasicPay").DefaultCellStyle = currencyFormatter
            .Columns("BasicCharge").Visible = True
            .Columns("BasicCharge").DefaultCellStyle = currencyFormatter
            .Columns("OT1Pay").Visible = False
            .Columns("OT1Pay").DefaultCellStyle = currencyFormatter
            .Columns("OT2Pay").Visible = False
            .Columns("OT2Pay").DefaultCellStyle = currencyFormatter
            .Columns("OT3Pay").Visible = False
            .Columns("OT3Pay").DefaultCellStyle = currencyFormatter
            .Columns("OT1Charge").Visible = False
            .Columns("OT1Charge").DefaultCellStyle = currencyFormatter
            .Columns("OT2Charge").Visible = False
            .Columns("OT2Charge").DefaultCellStyle = currencyFormatter
            .Columns("OT3Charge").Visible = False
            .Columns("OT3Charge").DefaultCellStyle = currencyFormatter
            .Columns("Lastupdate").Visible = False
            .Columns("DayPremium").Visible = False
            .Columns("PayRollNotes").Visible = False
            .Columns("Id").Visible = False

        End With
    End Sub

    ''' <summary>
    ''' Raised by the controller; it reapplies the filter and caption for the current weekEnding
    ''' without fetching anything from the server.
    ''' </summary>
    Private Sub OnOperativesInput()
        BindingSource1.Filter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, weekEnding.ToString("dd MMM yyyy"))
        ToolStripLabel1.Text = jobDescription & " at " & coName & ".   Week Ending " & weekEnding.ToString("ddd dd MMM yyyy")
    End Sub

    ''' <summary>
    ''' Blocks the carry-forward when the contract's EndDate is before today: an EndDate of 1 Mar
    ''' seen on 10 Mar shows the message, while an EndDate equal to today passes. On success the
    ''' contract's CurrentWeekEnd becomes the displayed week.
    ''' </summary>
    Private Sub NewWeek()

        If Not drContract.IsNull("EndDate") Then
            If CDate(drContract("EndDate")).Date < Date.Today Then
                MessageBox.Show("Contract end date exceeded - change/clear End Date if contract continuing")

                Exit Sub
            End If
        End If
        ' Must run before CurrentWeekEnd is updated; CopyForward2 also merges every server row of
        ' the contract, which is how an already-saved week appears after a date change.
        CopyForward2()

        currentWeekEnd = weekEnding
        drContract("CurrentWeekEnd") = weekEnding
        drContract.EndEdit()
    End Sub

    ''' <summary>
    ''' Subscribed in Load and removed on Disposed; the body is empty, so column changes currently
    ''' trigger nothing.
    ''' </summary>
    Private Sub OnColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
    End Sub

    Public Function ContractIdent() As String
        Return contractId
    End Function

    ''' <summary>
    ''' Wired to the controller's save event; the grid's cell edit is committed first so its value
    ''' reaches the row before the BindingSource and contract row edits are ended. It relies on Load
    ''' having set drContract.
    ''' </summary>
    Public Sub Endedit()
        DataGridView1.EndEdit()
        BindingSource1.EndEdit()
        drContract.EndEdit()
    End Sub

    ''' <summary>
    ''' Removes every ordinary space but leaves tabs, so "01 23 45" gives "012345"; blank input
    ''' returns "", and Nothing makes Trim throw, which is caught and returns Nothing.
    ''' </summary>
    Private Function RemoveSpaces(ByVal str As String) As String
        Try
            If str.Trim = "" Then
                Return ""
            Else
                Dim sb As New System.Text.StringBuilder
                sb.Append(str)
                sb.Replace(" ", "")
                Return sb.ToString
            End If
        Catch
            Return str
        End Try

    End Function
    ''' <summary>
    ''' A check box cell does not push its value to the row until the cell loses focus, so Boolean
    ''' cells are committed as soon as they turn dirty; other cell types keep normal editing.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        If DataGridView1.CurrentCell.ValueType Is GetType(System.Boolean) Then
            DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
            DataGridView1.EndEdit()
        End If
    End Sub

    ''' <summary>
    ''' Accepts any drag over the grid; DragDrop decides what the data means.
    ''' </summary>
    Private Sub Datagridview1_DragEnter(ByVal sender As Object, _
  ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragEnter

        e.Effect = DragDropEffects.All
    End Sub
    ''' <summary>
    ''' Expects comma-separated text whose first item is a code and whose second is an id, so "0,X"
    ''' yields code "0" and id "X". Code 0 adds contact X as a new operative for this week, code 23
    ''' fills Word file X from the selected row, and any other code is ignored. Errors are shown as
    ''' message boxes.
    ''' </summary>
    Private Sub DataGridView1_DragDrop(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragDrop

        Dim objDragDropData As DataObject = e.Data

        Try
            Dim blnDataAvailable As Boolean = objDragDropData.GetDataPresent(DataFormats.CommaSeparatedValue, False)
            If blnDataAvailable Then

                Dim colFiles() As String = objDragDropData.GetData(DataFormats.CommaSeparatedValue, False).split(",")
                'Test for new contact
                If colFiles(0) = "0" Then
                    ' The contact row is looked up locally by id; an unknown contact ends the drop
                    ' without creating a row.
                    Dim drOp As DataRow = Datasource.FindContact(colFiles(1))
                    If drOp Is Nothing Then
                        Exit Sub
                    End If
                    ' NewOperative has already added the row to the table with a new key and this
                    ' week's WeekEnding, so the assignments below edit a live row that the filter
                    ' shows once ContractId is set.
                    Dim dr As DataRow = NewOperative()

                    dr("ContractId") = contractId
                    dr("OperativeName") = drOp("DisplayName").ToString
                    ' Column 0 of the contact row is used as the contact's id here and in the logs
                    ' and PayRollNo lookup below.
                    dr("OperativeId") = drOp(0).ToString
                    dr("JobTitle") = drOp("JobTitle").ToString
                    dr("MobileTel") = drOp("MobileTel").ToString
                    If dsData.Tables("Contracts2").Columns.Contains("SiteName") Then
                        dr("SiteName") = drContract("SiteName").ToString
                    End If
                    ' The contract row records only the most recently dropped operative.
                    drContract("OperativeId") = drOp(0).ToString
                    dr("StartDate") = weekEnding.Date

                    ' PayRollNo is read from the server's Candidates table for this contact rather
                    ' than from the local contact row.
                    dr("PayRollNo") = SoldeTec.Application.DataService.DataServer.GetItem("Candidates", drOp(0), "PayRollNo")
                    If dsData.Tables("OperativesTime").Columns.Contains("PaymentMade") Then
                        dr("PaymentMade") = False
                    End If
                    dr.EndEdit()
                    drOp.EndEdit()

                    ' One log entry goes against the operative, and the second is written only
                    ' when the contract has a CompanyId.
                    Datasource.CreateLog(0, drOp(0), "Contracted to " & coName & ". Job: " & jobDescription, "", 1, Date.Now, "")

                    If drContract("CompanyId").ToString <> "" Then
                        Datasource.CreateLog(2, drContract("CompanyId"), drOp("DisplayName") + " assigned to Job: " + jobDescription, "", 1, Date.Now, "")
                    End If


                    ' dr(0) is the new row's key, so the dialog opens on the record just created.
                    Dim dlg As New Operative(CStr(dr(0)))
                    dlg.ShowDialog()
                    dlg.Dispose()

                ElseIf colFiles(0) = "23" Then
                    'We will use this routine to assign the timesheet to the highlighted operative
                    'Rely upon Files firing a notification event when the file closes.
                    'no data returned from the DropFormat.

                    If DataGridView1.SelectedRows.Count = 0 Then Exit Sub
                    ' The file must first be copied to a temporary path; ToTempFile returning
                    ' Nothing ends the drop silently.
                    Dim tempfile As String = SoldeTec.Application.FileServer.ToTempFile(colFiles(1))
                    If tempfile Is Nothing Then Exit Sub
                    ' Grid row indices line up with BindingSource positions because the grid is
                    ' bound directly to BindingSource1; the row's Id is passed so
                    ' ShowAssignmentForm can find it again.
                    Dim RowIndex As Integer = DataGridView1.SelectedRows(0).Index
                    ShowAssignmentForm(tempfile, BindingSource1.Item(RowIndex)("Id").ToString)

             End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Collects merge values from one OperativesTime row and its contract into a dictionary, opens
    ''' the file in a new visible Word instance and replaces recognised fields with those values. A
    ''' field whose visible text is at least three characters has its first and last characters
    ''' removed and is matched case-insensitively, so text shown as [Role] becomes "role" and
    ''' receives the job title.
    ''' </summary>
    Private Sub ShowAssignmentForm(ByVal tempFile As String, ByVal OperTimeId As String)

        Dim RowIndex As Integer = BindingSource1.Find("Id", OperTimeId)
        Dim rvOperTime As DataRowView = BindingSource1.Item(RowIndex)
        Dim fields As New Dictionary(Of String, String)
        Dim opContractId As String = rvOperTime.Item("ContractId").ToString
        ' This local lookup uses the row's own ContractId and hides the drContract field within
        ' this method.
        Dim drContract As DataRow = dsData.Tables("Contracts2").Rows.Find(opContractId)

        fields.Add("School", drContract("CompanyName").ToString)
        fields.Add("ClientContact", drContract("DisplayName").ToString)
        fields.Add("ReportTo", drContract("ReportTo").ToString)
        fields.Add("OperativeName", rvOperTime("OperativeName").ToString)
        If Not rvOperTime.Row.IsNull("StartDate") Then
            fields.Add("StartDate", CDate(rvOperTime("StartDate")).ToString("dd MMM yyyy"))
        Else
            fields.Add("StartDate", "Not Entered")
        End If
        If Not rvOperTime.Row.IsNull("EndDate") Then
            ' The span is computed in whole days, with CInt rounding any fractional part, and then
            ' passed to Duration: a start of 1 Mar and an end of 22 Mar gives 21 days and "3
            ' weeks".
            fields.Add("Duration", Duration(CInt(CDate(rvOperTime("EndDate")).Subtract(CDate(rvOperTime("StartDate"))).TotalDays)))
        Else
            fields.Add("Duration", "Not Entered")
        End If
        fields.Add("WeeksAccrued", "")
        fields.Add("Role", rvOperTime.Item("JobTitle").ToString)
        fields.Add("Location", rvOperTime.Item("SiteName").ToString)
        fields.Add("Hours", rvOperTime.Item("HoursOfWork").ToString)
        ' CDec needs a numeric BasicCharge, and the "c" format uses the current culture's
        ' currency.
        fields.Add("ChargeRate", CDec(rvOperTime.Item("BasicCharge")).ToString("c"))
        fields.Add("OperativeDetails", OperativeDetails(rvOperTime.Item("OperativeId").ToString))
        fields.Add("Business", "Educational Establishment")

        wrdApp = CreateObject("Word.Application")
        wrdDoc = wrdApp.Documents.Open(tempFile)
        wrdDoc.Select()
        wrdApp.Visible = True
        ' A document with no fields is simply left open.
        If wrdDoc.Fields.Count = 0 Then Exit Sub

        Dim fld As Word2000.Field
        Dim fldname As String
        For Each fld In wrdDoc.Fields
            fld.Select()
            wrdSelection = wrdApp.Selection
            ' Only plain text selections are considered, so other field results are skipped;
            ' fields whose names match no Case keep their text.
            If wrdSelection.Type = Word2000.WdSelectionType.wdSelectionNormal Then
                If wrdSelection.Text.Length < 3 Then
                    fldname = ""
                Else
                    fldname = wrdSelection.Text.Substring(1, wrdSelection.Text.Length - 2)
                    Select Case fldname.ToLower
                        Case Is = "school"
                            ' TypeText replaces the selected field text with the value.
                            wrdSelection.TypeText(fields("School"))
                        Case Is = "clientcontact"
                            wrdSelection.TypeText(fields("ClientContact"))
                        Case Is = "reportto"
                            wrdSelection.TypeText(fields("ReportTo"))
                        Case Is = "operativename"
                            wrdSelection.TypeText(fields("OperativeName"))
                        Case Is = "startdate"
                            wrdSelection.TypeText(fields("StartDate"))
                        Case Is = "duration"
                            wrdSelection.TypeText(fields("Duration"))
                        Case Is = "role"
                            wrdSelection.TypeText(fields("Role"))
                        Case Is = "location"
                            wrdSelection.TypeText(fields("Location"))
                        Case Is = "hours"
                            wrdSelection.TypeText(fields("Hours"))
                        Case Is = "chargerate"
                            wrdSelection.TypeText(fields("ChargeRate"))
                        Case Is = "operativedetails"
                            wrdSelection.TypeText(fields("OperativeDetails"))
                        Case Is = "business"
                            wrdSelection.TypeText(fields("Business"))

                    End Select


                End If


            End If
        Next


    End Sub
    ''' <summary>
    ''' Under 7 days returns "n days", including zero and negative counts; otherwise it returns
    ''' whole weeks with the remainder dropped. 20 days goes to 13 (1 week) and then 6 (2 weeks),
    ''' giving "2 weeks"; 14 goes to 7 and then 0, also giving "2 weeks".
    ''' </summary>
    Private Function Duration(ByVal days As Integer) As String
        If days < 7 Then
            Return days.ToString & " days"
        Else
            Dim weeks As Integer = 0
            Dim [rem] As Integer = days
            Do Until [rem] < 7
                [rem] -= 7
                Select Case [rem]
                    Case Is < 0
                        Return weeks.ToString & " weeks"
                    Case Is = 0
                        weeks += 1
                        Return weeks.ToString & " weeks"
                    Case Is > 0
                        weeks += 1
                        If [rem] < 7 Then Return weeks.ToString & " weeks"

                End Select

            Loop
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds a multi-line address block for the contact: name and Address1 always, then Address2,
    ''' Address3 and City only when non-empty, with a newline after every line, including the last.
    ''' A missing contact shows a message and returns "Not Found".
    ''' </summary>
    Private Function OperativeDetails(ByVal contactId As String) As String
        Dim drOp As DataRow = Datasource.FindContact(contactId)
        If drOp Is Nothing Then
            MessageBox.Show("Operative not found")
            Return "Not Found"
        Else
            Dim sb As New System.Text.StringBuilder

            sb.Append(drOp("DisplayName").ToString & Environment.NewLine)
            sb.Append(drOp("Address1").ToString & Environment.NewLine)
            If Not String.IsNullOrEmpty(drOp("Address2").ToString) Then
                sb.Append(drOp("Address2").ToString & Environment.NewLine)
            End If
            If Not String.IsNullOrEmpty(drOp("Address3").ToString) Then
                sb.Append(drOp("Address3").ToString & Environment.NewLine)
            End If
            If Not String.IsNullOrEmpty(drOp("City").ToString) Then
                sb.Append(drOp("City").ToString & Environment.NewLine)
            End If
            Return sb.ToString
        End If
    End Function

    ''' <summary>
    ''' Creates an OperativesTime row with a new string key in column 0, this week's WeekEnding,
    ''' zero pay, charge and hours, all day ticks cleared, empty text fields and today's Lastupdate,
    ''' and adds it to the table at once. ContractId is left for the caller, and the grid filter
    ''' hides the row until it is set.
    ''' </summary>
    Private Function NewOperative() As DataRow
        Dim rw As DataRow = dsData.Tables("OperativesTime").NewRow
        Try
            rw(0) = SoldeTec.Application.Factory.GetStringKey
            rw("BasicPay") = CDbl(0)
            rw("BasicCharge") = CDbl(0)
            rw("WeekEnding") = weekEnding.Date
            rw("BasicHours") = CDbl(0)
            rw("PAYE") = ""
            rw("Notes") = ""
            rw("PayRollNo") = ""
            rw("TimeSheetNo") = ""
            rw("SiteName") = ""
            rw("MobileTel") = ""
            rw("Mon") = False
            rw("Tue") = False
            rw("Wed") = False
            rw("Thu") = False
            rw("Fri") = False
            rw("Sat") = False
            rw("Sun") = False
            rw("OT1Pay") = CDbl(0)
            rw("OT2Pay") = CDbl(0)
            rw("OT3Pay") = CDbl(0)
            rw("OT1Hours") = CDbl(0)
            rw("OT2Hours") = CDbl(0)
            rw("OT3Hours") = CDbl(0)
            rw("OT1Charge") = CDbl(0)
            rw("OT2Charge") = CDbl(0)
            rw("OT3Charge") = CDbl(0)
            rw("Lastupdate") = Date.Now.Date
            rw.EndEdit()
            dsData.Tables("OperativesTime").Rows.Add(rw)
        Catch ex As Exception
            ' After a failure the row is still returned, possibly without having been added to the
            ' table.
            MessageBox.Show("New Operative " & ex.ToString)
        End Try
        Return rw

    End Function

    ''' <summary>
    ''' Handles the controller's date change: it switches the displayed week, re-filters and runs
    ''' NewWeek. If NewWeek stops on a past end date, only rows already in the dataset for that week
    ''' are shown.
    ''' </summary>
    Private Sub OnDateSelected(ByVal dt As Date)
        Try
            weekEnding = dt.Date
            ToolStripLabel1.Text = jobDescription & " at " & coName & ".  Week Ending " & weekEnding.ToString("ddd dd MMM yyyy")
            BindingSource1.Filter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, weekEnding.ToString("dd MMM yyyy"))
            NewWeek()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel is set back to False, so the form always closes; only the parent's DateSelected
    ''' handler is detached here.
    ''' </summary>
    Private Sub ListOperatives_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' This is to remove handler when form is closing.

        e.Cancel = True
        RemoveHandler parentObject.DateSelected, AddressOf OnDateSelected
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' For each operative in operativesList with no row for the displayed week, it walks that
    ''' operative's rows on the contract in EndDate-descending order. It stops without copying at
    ''' the first row whose StartDate is after the week, skips rows with no EndDate or an EndDate
    ''' before the week, and copies the first row whose EndDate is on or after the week. With a week
    ''' ending 14 Mar, a row running 1 Mar to 31 Mar is copied, while a row that ended 7 Mar is not.
    ''' </summary>
    Private Sub CopyForward2()
        Dim drv As DataRowView
        Dim dvOperative As DataView = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            'Save any cached changes to the data
            If dsData.HasChanges Then
                Datasource.EndEdits()
                DataGridView1.EndEdit()
                Datasource.Save()
            End If

            ' Pending edits are saved first, then all of the contract's rows on the server are
            ' merged in, so both the existence check and the source search see every week, not
            ' just the displayed one.
            dsData.Tables("OperativesTime").Merge(SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format("Select * from OperativesTime where ContractId='{0}'", SqlText(Me.contractId))))

            dvOperative = New DataView(dsData.Tables("OperativesTime"))
            'look for a record for the current week first and the previous week then the
            'records from the beginning of the contract
            For Each OperativeId As String In Me.operativesList

                ' Skips an operative who already has a row for the displayed week, so running this
                ' twice adds nothing new.
                dvOperative.RowFilter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}' AND OperativeId='{2}'", Me.contractId, Me.weekEnding.ToString("yyyy-MM-dd"), OperativeId)
                If dvOperative.Count > 0 Then
                    'do nothing
                Else
                    dvOperative.RowFilter = String.Format("ContractId = '{0}' AND  OperativeId='{1}'", Me.contractId, OperativeId)
                    dvOperative.Sort = "EndDate DESC"
                    For Each drv In dvOperative
                        If Not drv.Row.IsNull("StartDate") Then
                            If Me.weekEnding.Date < CDate(drv("StartDate")).Date Then
                                'do nothing
                                Exit For
                            End If
                        End If
                        'exit for when enddate > currentWeek
                        If drv.Row.IsNull("EndDate") Then
                            'do nothing
                        ElseIf CDate(drv("EndDate")).Date < Me.weekEnding.Date Then
                            'do nothing
                        Else
                            ' Exit For ensures at most one new row per operative per call.
                            CreateNewOpTime(drv("Id").ToString, OperativeId)
                            Exit For
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Error in Copying Operatives forward " & ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
            If dvOperative IsNot Nothing Then dvOperative.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Copies one source row, found by Id (which needs a primary key on OperativesTime), into a new
    ''' row for the displayed week. It takes every String column except Id and PayRollNotes, plus
    ''' every Decimal and Boolean column such as rates and day ticks. Hours are reset to zero and
    ''' StartDate and EndDate are copied, while columns of other types keep NewOperative's values. A
    ''' source with BasicHours 37.5 gives a new row with 0 hours and the same BasicPay.
    ''' </summary>
    Private Sub CreateNewOpTime(ByVal Id As String, ByVal operativeId As String)
        Dim drOper As DataRow = Me.dsData.Tables("OperativesTime").Rows.Find(Id)
        If drOper Is Nothing Then
            MessageBox.Show("OperativesTime record not found")
            Exit Sub
        End If
        Dim dr As DataRow = NewOperative()
        dr("ContractId") = drOper("ContractId")
        For Each dc As DataColumn In dsData.Tables("OperativesTime").Columns
            ' The type name is compared through Option Compare Text, so the letter case of
            ' "String" does not matter.
            Select Case dc.DataType.Name
                Case Is = "String"
                    If dc.ColumnName <> "Id" Then
                        If dc.ColumnName <> "PayRollNotes" Then
                            dr(dc.ColumnName) = drOper(dc.ColumnName)
                        End If
                    End If
                Case Is = "Decimal", "Boolean"
                    dr(dc.ColumnName) = drOper(dc.ColumnName)
            End Select
        Next
        dr("BasicHours") = 0.0
        dr("OT1Hours") = 0.0
        dr("OT2Hours") = 0.0
        dr("OT3Hours") = 0.0
        dr("EndDate") = drOper("EndDate")
        dr("StartDate") = drOper("StartDate")
        dr.EndEdit()
    End Sub
    ''' <summary>
    ''' Copies forward only from exactly seven days before the displayed week, with no per-operative
    ''' search. It returns False, with a status message, when that week has no rows. A row is
    ''' skipped when its EndDate is on or before that previous week ending: for a week ending 14
    ''' Mar, a row ending 7 Mar is skipped, while rows ending 10 Mar or with no EndDate are copied.
    ''' Unlike CreateNewOpTime, StartDate is not copied.
    ''' </summary>
    Private Function CopyForward() As Boolean
        Try

            Cursor.Current = Cursors.WaitCursor
            'Save any cached changes to the data
            If dsData.HasChanges Then
                Datasource.EndEdits()
                DataGridView1.EndEdit()
                Datasource.Save()
            End If
            Dim dtPrevWeekEnd As Date = Me.weekEnding.AddDays(-7).Date
            Dim strFilter As String = String.Format("(ContractId = '{0}' )", SqlText(contractId))
            ' This variant loads the contract's rows through SelectFromTable with a filter string
            ' rather than a full SQL query.
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("OperativesTime", strFilter))

            Dim dv As New DataView(dsData.Tables("OperativesTime"))
            dv.RowFilter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, weekEnding.ToString("yyyy-MM-dd"))

            Dim dvLastWeek As New DataView(dsData.Tables("OperativesTime"))
            dvLastWeek.RowFilter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, dtPrevWeekEnd.ToString("yyyy-MM-dd"))
            If dvLastWeek.Count = 0 Then
                dvLastWeek.Dispose()
                SoldeTec.Application.ShowStatus(Me, "There are no Operatives to Copy Forward from last week")
                Return False
            Else
                Dim drv As DataRowView
                Dim drNew As DataRow
                Dim blnSkipThis As Boolean = False
                For Each drv In dvLastWeek
                    blnSkipThis = False
                    ' Only copy forward those operatives without an end date
                    If Not drv.Row.IsNull("EndDate") Then
                        ' Compares a late-bound field value with a Date at run time; a null
                        ' EndDate never reaches this line.
                        If drv("EndDate") <= dtPrevWeekEnd Then
                            blnSkipThis = True
                        End If
                    End If
                    If Not blnSkipThis Then
                        drNew = NewOperative()
                        drNew("ContractId") = drv("ContractId")
                        For Each dc As DataColumn In dsData.Tables("OperativesTime").Columns
                            Select Case dc.DataType.Name
                                Case Is = "String"
                                    If dc.ColumnName <> "Id" Then
                                        If dc.ColumnName <> "PayRollNotes" Then
                                            drNew(dc.ColumnName) = drv(dc.ColumnName)
                                        End If
                                    End If
                                Case Is = "Decimal", "Boolean"
                                    drNew(dc.ColumnName) = drv(dc.ColumnName)
                            End Select
                        Next
                        drNew("BasicHours") = 0.0
                        drNew("OT1Hours") = 0.0
                        drNew("OT2Hours") = 0.0
                        drNew("OT3Hours") = 0.0
                        drNew("EndDate") = drv("EndDate")
                        drNew.EndEdit()
                    End If

                Next
                dvLastWeek.Dispose()
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show("Error in Copying Operatives forward " & ex.ToString)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Opens the Operative dialog for the current row's key after committing any pending row edit;
    ''' errors, including having no current row, are ignored by the empty Catch.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick

        Try
            Dim intRow As Integer = DataGridView1.CurrentRow.Index
            If intRow < 0 Then Exit Sub

            BindingSource1.EndEdit()
            Dim dlg As New Operative(CStr(BindingSource1.Item(intRow)(0)))
            dlg.ShowDialog()
            dlg.Dispose()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Handles the Word template menu. One PrintForm is created on first use and reused; it
    ''' receives the contract, the displayed week and the clicked item's text as the template name.
    ''' </summary>
    Private Sub OnFileSelected(ByVal sender As Object, ByVal e As EventArgs)
        'Need to send all relevant fields from here to print file
        'for population of the Word template
        If PrintObj Is Nothing Then PrintObj = New PrintForm

        Dim alResults(1) As String
        PrintObj.Print(contractId, weekEnding, sender.text)

    End Sub

    ''' <summary>
    ''' Does nothing when the week has no rows or the contract row cannot be found; otherwise it
    ''' commits pending edits and shows the Word template menu at a fixed point on the tool strip.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        If BindingSource1.Count = 0 Then Exit Sub
        BindingSource1.EndEdit()

        drContract = dsData.Tables("Contracts2").Rows.Find(contractId)
        If drContract Is Nothing Then Exit Sub

        'Display the selected search template menu
        If ContextMenu2.MenuItems.Count = 0 Then
            MessageBox.Show("There are no Template files for this module")
            Exit Sub
        End If
        'put the cursor back on screen & show the menu
        ContextMenu2.Show(ToolStrip1, New Point(25, 15))

    End Sub

    ''' <summary>
    ''' Clears every selected check box cell across all day columns and selected rows, then commits,
    ''' so unchecked days stay in the data.
    ''' </summary>
    Private Sub ClearTicksOnSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearTicksOnSelectedToolStripMenuItem.Click
        For Each cl As DataGridViewCell In DataGridView1.SelectedCells
            If cl.ValueType Is GetType(System.Boolean) Then
                cl.Value = False
            End If
        Next
        DataGridView1.EndEdit()
        BindingSource1.EndEdit()
    End Sub

    ''' <summary>
    ''' Works only on the current row, which must also be selected and have a MobileTel. Spaces are
    ''' stripped from the number before the quick-text dialog opens, and only an OK result with
    ''' non-empty text is logged against the operative with the text and number; exceptions inside
    ''' the Try are ignored.
    ''' </summary>
    Private Sub SendSMSTextToSelectedOpearativeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendSMSTextToSelectedOpearativeToolStripMenuItem.Click

        Dim intRow As Integer = DataGridView1.CurrentRow.Index
        If intRow < 0 Then Exit Sub

        Try
            If Not DataGridView1.Rows(intRow).Selected Then Exit Sub
            If BindingSource1.Item(intRow)("MobileTel").ToString = "" Then Exit Sub
            Dim strText As String = ""

            Dim objFrm As Object = SoldeTec.Application.Factory.GetQuickText(RemoveSpaces(BindingSource1.Item(intRow)("MobileTel").ToString))  'New QuickText
            Dim resp As DialogResult = objFrm.ShowDialog()

            If resp = Windows.Forms.DialogResult.OK Then
                strText = objFrm.GetText

                If strText <> "" Then
                    Dim dvrOp As DataRowView = BindingSource1.Item(intRow)

                    Datasource.CreateLog(0, dvrOp("OperativeId"), "Mobile Text sent", strText & vbCrLf & dvrOp("MobileTel").ToString, 4, Date.Now, "")

                End If
            End If
            objFrm.Dispose()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens the contact form for the current row's OperativeId and name; failures are ignored.
    ''' </summary>
    Private Sub ShowSelectedOperativesFormToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSelectedOperativesFormToolStripMenuItem.Click

        Try
            Dim intRow As Integer = DataGridView1.CurrentRow.Index
            If intRow < 0 Then Exit Sub

            SoldeTec.Application.Factory.ShowContact(BindingSource1.Item(intRow)("OperativeId").ToString,
             BindingSource1.Item(intRow)("OperativeName").ToString, 2)


        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Ticks every selected Boolean cell and commits, mirroring the clear-ticks handler.
    ''' </summary>
    Private Sub SetTicksOnSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetTicksOnSelectedToolStripMenuItem.Click
        For Each cl As DataGridViewCell In DataGridView1.SelectedCells
            If cl.ValueType Is GetType(System.Boolean) Then
                cl.Value = True
            End If
        Next
        DataGridView1.EndEdit()
        BindingSource1.EndEdit()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        DataGridView1.SelectAll()
    End Sub

    ''' <summary>
    ''' Manual carry-forward for the displayed week; operatives who already have a row for it are
    ''' skipped.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        CopyForward2()
    End Sub

    ''' <summary>
    ''' Adds a placeholder row named "Booking" with an empty OperativeId for this contract and week,
    ''' then opens the Operative dialog on its new key so details can be filled in.
    ''' </summary>
    Private Sub AddUnNamedOperativeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddUnNamedOperativeToolStripMenuItem.Click
        Dim dr As DataRow = NewOperative()

        dr("ContractId") = contractId
        dr("OperativeName") = "Booking"
        dr("OperativeId") = ""
        dr("JobTitle") = ""
        dr("MobileTel") = ""
        If dsData.Tables("Contracts2").Columns.Contains("SiteName") Then
            dr("SiteName") = drContract("SiteName").ToString
        End If
        dr.EndEdit()

        Dim dlg As New Operative(CStr(dr(0)))
        dlg.ShowDialog()
        dlg.Dispose()

    End Sub

    ''' <summary>
    ''' Public and active only when the ShowAvailability setting is on. It syncs Availability with
    ''' the day ticks for the seven days from weekEnding minus 6 through weekEnding. days(idx) is
    ''' paired with that start date plus idx, so Mon is the Monday six days earlier only when
    ''' weekEnding is a Sunday.
    ''' </summary>
    Public Sub UpdateAvailability()
        If Not SoldeTec.Application.Settings.ShowAvailability Then Exit Sub
        Dim days() As String = New String() {"Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun"}

        Try

            Dim idx As Integer
            Dim drwNew As DataRow

            Dim dtStartDate As Date = weekEnding.AddDays(-6)
            ' This week's availability for all contacts is merged in from the database; unsaved
            ' Availability changes in memory (another bookings tab's) are kept.
            dsData.Tables("Availability").Merge(SoldeTec.Application.DataService.DataServer.SQLQuery(String.Format("Select * From Availability Where DateAvailable>='{0}T00:00:00' AND DateAvailable<='{1}T23:59:59'", dtStartDate.ToString("yyyy-MM-dd"), Me.weekEnding.ToString("yyyy-MM-dd"))), True)
            Dim dvAvail As New DataView(dsData.Tables("Availability"))

            ' Re-applies the contract and week filter so the loop visits only this week's time
            ' rows.
            BindingSource1.Filter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", Me.contractId, weekEnding.ToString("dd MMM yyyy"))
            For Each drvOp As DataRowView In BindingSource1

                'and loop through the OperativesTime records
                For idx = 0 To 6
                    ' Selects one contact's Availability rows for one calendar day; only the first
                    ' match, dvAvail(0), is ever changed.
                    dvAvail.RowFilter = String.Format("ContactId = '{0}' AND DateAvailable>='{1} 00:00:00' AND DateAvailable <='{1} 23:59:59'", drvOp("OperativeId"), dtStartDate.AddDays(idx).ToString("dd MMM yyyy"))


                    If CBool(drvOp.Item(days(idx))) Then
                        'if found set the status to book and the dateavailable and the contract Id.
                        If dvAvail.Count > 0 Then
                            ' A ticked day marks an existing Availability row as Booked for this
                            ' contract, even if it belonged to another contract.
                            dvAvail(0).Item("Status") = "Booked"
                            dvAvail(0)("ContractId") = Me.contractId
                            dvAvail(0).EndEdit()
                        Else
                            'if no Available record and the dayCheckbox =True
                            'create a new record and set status to booked and the dateAvailable
                            drwNew = dsData.Tables("Availability").NewRow
                            drwNew(0) = SoldeTec.Application.Factory.GetStringKey
                            ' weekEnding has no time part, so the new row's DateAvailable falls at
                            ' midnight of that day.
                            drwNew("DateAvailable") = dtStartDate.AddDays(idx)  'This will adjust for the day of the week to a midnight time on the selected day
                            drwNew("ContactId") = drvOp("OperativeId")
                            drwNew("Status") = "Booked"
                            drwNew("ContractId") = contractId
                            drwNew.EndEdit()
                            dsData.Tables("Availability").Rows.Add(drwNew)

                        End If
                    Else
                        'if daycheckbox is false set the status to Free and clear the contractId
                        'if the contractId = the current contractId
                        If dvAvail.Count > 0 Then
                            ' An unticked day removes the Availability row only if it is booked to
                            ' this contract; rows for other contracts are left alone.
                            If dvAvail(0)("ContractId").ToString = contractId Then
                                dvAvail(0).Delete()
                            End If
                        End If
                    End If
                Next
            Next
            BindingSource1.EndEdit()

        Catch ex As Exception
            MessageBox.Show("UpdateAvailability " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Excel menu. A template whose name starts with "total" in any case goes to
    ''' TotalStaffTimeSheet; otherwise the template is copied to a temporary file, queued for
    ''' deletion, and used only if its name ends with .xls and the file exists. The sheet then gets
    ''' contract and client details in B3 to B9 and operative names from row 13 on.
    ''' </summary>
    Private Sub OnExcelFileSelected(ByVal sender As Object, ByVal e As EventArgs)

        If sender.text.ToString.ToLower.StartsWith("total") Then
            TotalStaffTimeSheet(sender.text.ToString)
            Exit Sub
        End If

        'Need to send all relevant fields from here to print file
        'for population of the Excel template
        Dim tempfile As String = SoldeTec.Application.FileServer.ToTempFile("Templates\ControlForms\" + sender.text)

        If tempfile Is Nothing Then
            MessageBox.Show("Template file not found")
            Exit Sub
        Else
            ' The temporary copy is queued for deletion before the extension check, so a rejected
            ' file is still cleaned up.
            Datasource.AddToDeleteList(tempfile)
            If Not tempfile.EndsWith(".xls") Then Exit Sub
            If Not System.IO.File.Exists(tempfile) Then
                MessageBox.Show("The required Excel template file was not found")
                Exit Sub
            End If
        End If

        'Open the Excel template file
        Dim excelApp As Excel.Application = CreateObject("Excel.Application")
        Dim wb As Excel.Workbook = excelApp.Workbooks.Open(tempfile)
        Dim ws As Excel.Worksheet = wb.Worksheets(1)
        ws.Name = "Week Ending " & weekEnding.ToLongDateString()
        excelApp.Visible = True
        Dim loopNo As Integer = 0
        Dim strRange As String = "A5"
        ' The array is 51 by 15 but only rows 0 to 49 and columns 0 to 13 are blanked; names go
        ' into column index 1, which lands in column B.
        Dim vals(50, 14) As Object 'A range variable
        Dim y, x As Integer
        For x = 0 To 13
            For y = 0 To 49
                vals(y, x) = ""
            Next
        Next
        Dim drw As DataRow = Datasource.FindContact(drContract("ClientId").ToString)
        ' The client contact is found through the contract's ClientId; if it is missing, the
        ' workbook stays open with only the sheet name set.
        If drw Is Nothing Then Exit Sub

        ws.Range("B3").Value = weekEnding.ToShortDateString
        ws.Range("B5").Value = drContract("CompanyName").ToString
        ws.Range("B5").Font.Bold = True
        ws.Range("b6").Value = drw("DisplayName").ToString
        ws.Range("B7").Value = drw("WorkTel").ToString
        ws.Range("B8").Value = drw("Email").ToString
        ws.Range("B9").Value = drContract("Description").ToString

        Dim dvrw As DataRowView

        Dim intDetails As Integer = 0
        ws.Range(strRange).Value = vals

        For Each dvrw In BindingSource1

            vals(intDetails, 1) = dvrw("OperativeName").ToString
            intDetails += 1
        Next

        'Excel timesheet tablerows have headers plus  row at top, so need to 
        ws.Range("A13").Resize(intDetails, 14).Value = vals
        ' The totals row sits one blank row below the last operative: with three operatives it is
        ' row 17, and each column from C to N sums rows 13 to 15.
        intDetails += 14
        ws.Range("B" & intDetails.ToString).Value = "Totals"
        ws.Range("B" & intDetails.ToString).Select()
        ws.Range("B" & intDetails.ToString).Font.Bold = True
        Dim totalColumns As String() = New String() {"C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N"}
        For Each column As String In totalColumns
            ws.Range(column & intDetails.ToString).Select()
            ws.Range(column & intDetails.ToString).Formula = "=SUM(" & column & "13:" & column & (intDetails - 2).ToString & ")"
        Next
        'Add the totals for the hours
        intDetails = 0
        ' Column N of each operative row is set to the sum of J to M on that row.
        For Each dvrw In BindingSource1
            ws.Range("N" & (intDetails + 13).ToString).Select()
            ws.Range("N" & (intDetails + 13).ToString).Formula = "=SUM(J" & (intDetails + 13).ToString & ":M" & (intDetails + 13).ToString & ")"
            intDetails += 1
        Next

        'clears any previous copied contents of clipboard
        System.Windows.Forms.Clipboard.Clear()

    End Sub

    ''' <summary>
    ''' Builds the total staff sheet from the same kind of temporary template copy. Per operative
    ''' row from 13, it writes name, payroll number and the basic, OT1 and OT2 charges in N, O and
    ''' P, then sets Q, R and S to K, L and M times those charges, and T to the sum of Q to S.
    ''' Columns N to T are formatted as pounds.
    ''' </summary>
    Private Sub TotalStaffTimeSheet(ByVal filename As String)

        Dim tempfile As String = SoldeTec.Application.FileServer.ToTempFile("Templates\ControlForms\" & filename)

        If tempfile Is Nothing Then
            MessageBox.Show("Template file not found")
            Exit Sub
        Else
            Datasource.AddToDeleteList(tempfile)
            If Not tempfile.EndsWith(".xls") Then Exit Sub
            If Not System.IO.File.Exists(tempfile) Then
                MessageBox.Show("The required Excel template file was not found")
                Exit Sub
            End If
        End If

        'Open the Excel template file
        Dim excelApp As Excel.Application = CreateObject("Excel.Application")
        Dim wb As Excel.Workbook = excelApp.Workbooks.Open(tempfile)
        Dim ws As Excel.Worksheet = wb.Worksheets(1)
        ws.Name = "Week Ending " & weekEnding.ToLongDateString()
        excelApp.Visible = True
        Dim drw As DataRow = Datasource.FindContact(drContract("ClientId").ToString)
        If drw Is Nothing Then
            MessageBox.Show("Client not found")
            Exit Sub
        End If
        ws.Range("A5").Value = "Company"
        ws.Range("A5").Font.Bold = True

        ws.Range("C3").Value = weekEnding.ToShortDateString
        ws.Range("C5").Value = drContract("CompanyName").ToString
        ws.Range("C5").Font.Bold = True
        ws.Range("C6").Value = drw("DisplayName").ToString
        ws.Range("C7").Value = drw("WorkTel").ToString
        ws.Range("C8").Value = drw("Email").ToString
        ws.Range("C9").Value = drContract("Description").ToString

        Dim intDetails As Integer = 13
        Dim rgn As Excel.Range

        For Each dvrw As DataRowView In BindingSource1

            ws.Cells(intDetails, 2) = dvrw("OperativeName").ToString
            ws.Cells(intDetails, 3) = dvrw("PayRollNo").ToString
            ws.Cells(intDetails, 14) = dvrw("BasicCharge").ToString
            ws.Cells(intDetails, 15) = dvrw("OT1Charge").ToString
            ws.Cells(intDetails, 16) = dvrw("OT2Charge").ToString
            ws.Range("Q" & intDetails.ToString).Select()
            ws.Range("Q" & intDetails.ToString).Formula = "=K" & intDetails.ToString & "*N" & intDetails.ToString
            ws.Range("R" & intDetails.ToString).Select()
            ws.Range("R" & intDetails.ToString).Formula = "=L" & intDetails.ToString & "*O" & intDetails.ToString
            ws.Range("S" & intDetails.ToString).Select()
            ws.Range("S" & intDetails.ToString).Formula = "=M" & intDetails.ToString & "*P" & intDetails.ToString
            ws.Range("T" & intDetails.ToString).Select()
            ws.Range("T" & intDetails.ToString).Formula = "=SUM(Q" & intDetails.ToString & ":S" & intDetails.ToString & ")"
            ' The formats apply to entire columns, so repeating them for each operative yields the
            ' same result as setting them once.
            rgn = ws.Range("N" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("O" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("P" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("Q" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("R" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("S" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            rgn = ws.Range("T" & intDetails.ToString).EntireColumn
            rgn.NumberFormat = "£#0.00"
            intDetails += 1
        Next

        'Excel timesheet tablerows have headers plus  row at top, so need to 
        intDetails += 1
        ws.Cells(intDetails, 2) = "Totals"
        rgn = ws.Range("B" & intDetails.ToString)
        rgn.Font.Bold = True
        Dim totalColumns As String() = New String() {"D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "Q", "R", "S", "T"}
        For Each column As String In totalColumns
            ws.Range(column & intDetails.ToString).Select()
            ws.Range(column & intDetails.ToString).Formula = "=SUM(" & column & "13:" & column & (intDetails - 2).ToString & ")"
        Next
        ' The certification text goes two rows below the totals, "Signed:" two rows lower, and
        ' "Date:" three rows after that.
        intDetails += 2
        ws.Cells(intDetails, 2) = "I certify that the hours above have been satisfactorily worked and that payment will be made in respect on these according to your terms I have received and accept as the basis for this transaction."
        rgn = ws.Range("B" & intDetails.ToString)
        rgn.Font.Bold = True
        intDetails += 2
        ws.Cells(intDetails, 2) = "Signed:"
        intDetails += 3
        ws.Cells(intDetails, 2) = "Date:"

    End Sub
    ''' <summary>
    ''' Shows the Excel template menu, or a message when Load found no non-.doc templates.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click

        If ContextMenu1.MenuItems.Count = 0 Then
            MessageBox.Show("There are no Excel Template files.")
            Exit Sub
        End If
        'put the cursor back on screen & show the menu
        ContextMenu1.Show(ToolStrip1, New Point(35, 15))
    End Sub

    ''' <summary>
    ''' After an OK from the rate dialog, each fully selected grid row gets the entered pay and
    ''' charge, using its row index as the BindingSource position; cell-only selections are not
    ''' affected.
    ''' </summary>
    Private Sub BasicRateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicRateToolStripMenuItem.Click

        Dim frm As New EnterRates("Enter Basic Pay/Charge")
        Dim dlgrst As DialogResult = frm.ShowDialog
        If dlgrst = Windows.Forms.DialogResult.OK Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                BindingSource1.Item(line.Index)("BasicPay") = frm.PayRate
                BindingSource1.Item(line.Index)("BasicCharge") = frm.ChargeRate
            Next
            BindingSource1.EndEdit()
        End If
        frm.Dispose()

    End Sub
    ''' <summary>
    ''' Same as the basic-rate handler, but it writes the overtime 1 pay and charge columns.
    ''' </summary>
    Private Sub OverTimeRate1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverTimeRate1ToolStripMenuItem.Click
        Dim frm As New EnterRates("Enter Overtime 1 Pay/Charge")
        Dim dlgrst As DialogResult = frm.ShowDialog
        If dlgrst = Windows.Forms.DialogResult.OK Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                BindingSource1.Item(line.Index)("OT1Pay") = frm.PayRate
                BindingSource1.Item(line.Index)("OT1Charge") = frm.ChargeRate
            Next
            BindingSource1.EndEdit()
        End If
        frm.Dispose()

    End Sub
    ''' <summary>
    ''' Same as the basic-rate handler, but it writes the overtime 2 pay and charge columns.
    ''' </summary>
    Private Sub OverTimeRate2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverTimeRate2ToolStripMenuItem.Click
        Dim frm As New EnterRates("Enter Overtime 2 Pay/Charge")
        Dim dlgrst As DialogResult = frm.ShowDialog
        If dlgrst = Windows.Forms.DialogResult.OK Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                BindingSource1.Item(line.Index)("OT2Pay") = frm.PayRate
                BindingSource1.Item(line.Index)("OT2Charge") = frm.ChargeRate
            Next
            BindingSource1.EndEdit()
        End If
        frm.Dispose()

    End Sub
    ''' <summary>
    ''' Same as the basic-rate handler, but it writes the overtime 3 pay and charge columns.
    ''' </summary>
    Private Sub OverTimeRate3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverTimeRate3ToolStripMenuItem.Click
        Dim frm As New EnterRates("Enter Overtime 3 Pay/Charge")
        Dim dlgrst As DialogResult = frm.ShowDialog
        If dlgrst = Windows.Forms.DialogResult.OK Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                BindingSource1.Item(line.Index)("OT3Pay") = frm.PayRate
                BindingSource1.Item(line.Index)("OT3Charge") = frm.ChargeRate
            Next
            BindingSource1.EndEdit()
        End If
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Writes the entered BasicHours to every fully selected row and commits; the overtime hours
    ''' are left unchanged.
    ''' </summary>
    Private Sub BasicHoursToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicHoursToolStripMenuItem.Click
        Dim frm As New EnterRates("Enter Basic Hours")
        Dim dlgrst As DialogResult = frm.ShowDialog
        If dlgrst = Windows.Forms.DialogResult.OK Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                BindingSource1.Item(line.Index)("BasicHours") = frm.BasicHours
            Next
            BindingSource1.EndEdit()
        End If
        frm.Dispose()
    End Sub
End Class
