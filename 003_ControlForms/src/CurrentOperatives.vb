''' <summary>
''' Shows a grid of operative time rows for the current user and the chosen week ending, taken from
''' the shared dataset, and can export them to an Excel sheet. On load it copies the OperativesTime
''' schema into a working table with two extra columns. It then fetches operatives for each of the
''' user's contracts from the data service, merges them into the dataset, fills the working table
''' and binds it to the grid. Controller events for a new date or user refill the table through the
''' same path, and Disposed removes those handlers.
''' </summary>
Public Class CurrentOperatives


#Region "Variables, Constructor and Init..."
    Private Datasource As Object
    Private dsData As DataSet
    Private weekEnding As Date
    Private alGrid As New ArrayList
    Private parentObject As ControlMain
    ''' <summary>
    ''' View over OperativesTime whose RowFilter is rewritten for every contract in OnDateSelected,
    ''' so no filter carries over between calls.
    ''' </summary>
    Private dvOperatives As DataView
    ''' <summary>
    ''' Working table bound to the grid: the OperativesTime schema plus CompanyName and Description
    ''' copied from the matching contract row.
    ''' </summary>
    Private dtJoined As DataTable
    Private dc As DataColumn
    Private dtContracts As DataTable
    Private currentUser As String
    Private Controller As CFController

    Public Sub New(ByVal dt As Date, ByVal ctrl As CFController, ByVal user As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Datasource is typed Object, so EndEdits, Save, GetDataset and FindContact are resolved
        ' at run time.
        Datasource = SoldeTec.Application.ActiveDocument.DataObject
        dsData = Datasource.GetDataset
        parentObject = Datasource.ParentObject

        Controller = ctrl
        ' The controller holds these handlers, and keeps this form reachable, until Disposed
        ' removes them.
        AddHandler Controller.OnDateChanged, AddressOf OnDateSelected
        AddHandler Controller.OnUserSelected, AddressOf OnUserSelected
        weekEnding = dt
        currentUser = user
    End Sub
#End Region

#Region "Reference Events..."
    Private Sub CurrentOperatives_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Controller.OnDateChanged, AddressOf OnDateSelected
        RemoveHandler Controller.OnUserSelected, AddressOf OnUserSelected
    End Sub

    Private Sub CurrentOperatives_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'setup data


        dvOperatives = New DataView(dsData.Tables("OperativesTime"))


        ' Clone copies only the schema, including any primary key; Rows.Find in OnDateSelected
        ' depends on that key and looks rows up by the first column's value.
        dtJoined = dsData.Tables("OperativesTime").Clone

        dc = New DataColumn
        dc.ColumnName = "CompanyName"
        dc.DataType = GetType(String)
        dtJoined.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Description"
        dc.DataType = GetType(String)
        dtJoined.Columns.Add(dc)

        ' Operatives must be merged into the dataset before OnDateSelected reads OperativesTime.
        SetupUser()

        With DataGridView1

            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = True

            BindingSource1.DataSource = dtJoined

            ' The table is filled before the grid is bound, and SetColumns runs after binding
            ' because the generated grid columns only exist once DataSource is set.
            OnDateSelected(weekEnding)

            .DataSource = BindingSource1

            SetColumns()
        End With

    End Sub

    Private Sub OnUserSelected(ByVal user As String)
        currentUser = user
        ' Rows from the previous user are dropped before the new user's contracts are fetched and
        ' the table is refilled.
        dtJoined.Clear()
        SetupUser()
        OnDateSelected(weekEnding)
    End Sub

    Private Sub SetupUser()
        ' Pending edits are ended and saved before the server rows are merged into the same
        ' dataset.
        Datasource.EndEdits()
        Datasource.Save()

        dtContracts = dsData.Tables("Contracts2")

        Dim dvContracts As New DataView(dtContracts)
        dvContracts.Sort = "CompanyName ASC"
        ' The filter matches usernames that begin with the current user, so "ab" also matches
        ' "abc"; EscapeLikeValue keeps wildcard characters in the name literal.
        dvContracts.RowFilter = String.Format("Username LIKE '{0}*'", ContractPanel.EscapeLikeValue(currentUser))

        Dim drv As DataRowView

        Try
            Cursor.Current = Cursors.WaitCursor
            For Each drv In dvContracts
                ' drv(0), the contract row's first column, is the key sent to the data service;
                ' OnDateSelected matches the same value against ContractId.
                dsData.Merge(SoldeTec.Application.DataService.DataServer.GetOperatives(drv(0).ToString))
            Next

            ' Reached only when every fetch succeeds.
            dvContracts.Dispose()

        Catch ex As Net.Sockets.SocketException
            MessageBox.Show("Data Service not available")

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Every column named here must exist in dtJoined, since the grid generates its columns from
    ''' that table.
    ''' </summary>
    Private Sub SetColumns()
        Dim currencyFormatter As New DataGridViewCellStyle
        currencyFormatter.Format = "C2" 'Or any other numeric format
        Dim numberFormatter As New DataGridViewCellStyle
        numberFormatter.Format = "F2"

        With DataGridView1
            .AutoResizeColumns()

            .AutoGenerateColumns = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False

            ' Only these three positions are fixed; the other columns keep their generated order.
            .Columns("OperativeName").DisplayIndex = 0
            .Columns("JobTitle").DisplayIndex = 1
            .Columns("CompanyName").DisplayIndex = 2


            .Columns("OperativeName").Visible = True
            .Columns("JobTitle").Visible = True
            .Columns("Mon").Visible = True
            .Columns("Tue").Visible = True
            .Columns("Wed").Visible = True
            .Columns("Thu").Visible = True
            .Columns("Fri").Visible = True
            .Columns("Sat").Visible = True
            .Columns("Sun").Visible = True
            ' F2 shows two decimals, so 37.5 appears as 37.50; C2 adds the current culture's
            ' currency symbol.
            .Columns("BasicHours").DefaultCellStyle = numberFormatter
            .Columns("BasicHours").Visible = True
            .Columns("TimeSheetNo").Visible = True
            .Columns("PayrollNo").Visible = True
            .Columns("BasicPay").DefaultCellStyle = currencyFormatter
            .Columns("BasicCharge").DefaultCellStyle = currencyFormatter
            .Columns("OperativeId").Visible = False
            .Columns("ContractId").Visible = False
            .Columns("WeekEnding").Visible = False
            .Columns("Notes").Visible = False
            .Columns("PAYE").Visible = False
            .Columns("BasicPay").Visible = True
            .Columns("BasicCharge").Visible = True
            .Columns("OT1Pay").Visible = False
            .Columns("OT2Pay").Visible = False
            .Columns("OT3Pay").Visible = False
            .Columns("OT1Charge").Visible = False
            .Columns("OT2Charge").Visible = False
            .Columns("OT3Charge").Visible = False
            .Columns("Lastupdate").Visible = False
            .Columns("DayPremium").Visible = False
            .Columns("PayRollNotes").Visible = False
            .Columns("Id").Visible = False
            .Columns("Description").Visible = False
            .Columns("PaymentMade").Visible = False
            .Columns("OT1Hours").Visible = False
            .Columns("OT2Hours").Visible = False
            .Columns("OT3Hours").Visible = False

        End With
    End Sub

#End Region

    Private Sub OnDateSelected(ByVal dt As DateTime)
        weekEnding = dt
        dtJoined.Clear()

        Try
            ' Uses the same user filter and sort as SetupUser, so rows are grouped by company
            ' name.
            Dim dvContracts As New DataView(dsData.Tables("Contracts2"))
            dvContracts.Sort = "CompanyName ASC"
            dvContracts.RowFilter = String.Format("Username LIKE '{0}*'", ContractPanel.EscapeLikeValue(currentUser))

            Dim drv As DataRowView
            For Each drv In dvContracts
                ' {1} takes the contract key and {0} the week as long date text, which drops any
                ' time of day.
                dvOperatives.RowFilter = String.Format("ContractId = '{1}' AND WeekEnding ='{0}'", weekEnding.ToLongDateString, drv(0).ToString)

                Dim drvOperative As DataRowView
                Dim dr As DataRow
                For Each drvOperative In dvOperatives
                    ' ImportRow copies values and row state, and the copy is then found by its key
                    ' so the contract's company and description can be added.
                    dtJoined.ImportRow(drvOperative.Row)
                    dr = dtJoined.Rows.Find(drvOperative(0))
                    dr("CompanyName") = drv("CompanyName").ToString
                    dr("Description") = drv("Description").ToString
                Next
            Next
            dvContracts.Dispose()
            ' Shows the row count, then the date as short weekday, day number, short month and
            ' year.
            ToolStripLabel1.Text = dtJoined.Rows.Count.ToString & " Operatives. Week ending " & weekEnding.ToString("ddd dd MMM yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

#Region "Excel Output..."

    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        ' Clicks on any other toolbar item, or on an empty table, export nothing.
        If e.ClickedItem IsNot ToolStripButton1 Then Return
        If dtJoined Is Nothing Then Return
        If dtJoined.Rows.Count = 0 Then Return

        Dim oExcel As Excel.Application = Nothing
        Dim oBook As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim oRange As Excel.Range
        Dim MissingValue As Object = System.Reflection.Missing.Value

        ' Late binding starts a new Excel instance, which stays visible while cells are written
        ' one at a time.
        oExcel = CreateObject("Excel.Application")
        oBook = oExcel.Workbooks.Add(MissingValue)
        oSheet = oBook.Sheets("sheet1")
        oSheet.Name = "Operatives Summary"

        ' Alerts are switched off while the sheet is filled, and on again at the end, so that closing
        ' the workbook asks to save it.
        oExcel.DisplayAlerts = False
        oExcel.Visible = True

        '' set up headers..

        oSheet.Range("B2").Value = "W/E " & weekEnding.ToShortDateString
        ' Headers go in row 4 from column B (2) to K (11), and data starts at row 6, so row 5
        ' stays blank.
        oSheet.Cells(4, 2) = "Name"
        oRange = oSheet.Range("b2").EntireColumn
        oRange.ColumnWidth = 20

        oSheet.Cells(4, 3) = "Job Title"
        oRange = oSheet.Range("c2").EntireColumn
        oRange.ColumnWidth = 12


        oSheet.Cells(4, 4) = "PayRollNo"
        oRange = oSheet.Range("D2").EntireColumn
        oRange.ColumnWidth = 10

        oSheet.Cells(4, 5) = "TimeSheet"
        oRange = oSheet.Range("E2").EntireColumn
        oRange.ColumnWidth = 10

        oSheet.Cells(4, 6) = "Mobile Tel"
        oRange = oSheet.Range("F2").EntireColumn
        oRange.ColumnWidth = 14


        oSheet.Cells(4, 7) = "Home Tel"
        oRange = oSheet.Range("G2").EntireColumn
        oRange.ColumnWidth = 14


        oSheet.Cells(4, 8) = "Work Hours"
        oRange = oSheet.Range("H2").EntireColumn
        oRange.ColumnWidth = 12
        ' "00.00" pads to two integer digits, so 7.5 shows as 07.50.
        oRange.NumberFormat = "00.00"


        oSheet.Cells(4, 9) = "Pay Rate"
        oRange = oSheet.Range("I2").EntireColumn
        oRange.ColumnWidth = 10
        oRange.NumberFormat = "00.00"

        oSheet.Cells(4, 10) = "Charge Rate"
        oRange = oSheet.Range("J2").EntireColumn
        oRange.ColumnWidth = 13
        oRange.NumberFormat = "00.00"


        oSheet.Cells(4, 11) = "Company"
        oRange = oSheet.Range("K2").EntireColumn
        oRange.ColumnWidth = 15

        oRange = oSheet.Range("b4", "k4")

        oRange.Font.Bold = True

        Dim i As Integer
        i = 0

        For Each dr As DataRow In dtJoined.Rows
            ' Table row i goes to sheet row 6 + i, so the third row (i = 2) lands on row 8.
            oSheet.Cells(6 + i, 2) = dr("OperativeName").ToString
            oSheet.Cells(6 + i, 3) = dr("JobTitle").ToString
            oSheet.Cells(6 + i, 4) = dr("PayRollNo").ToString
            oSheet.Cells(6 + i, 5) = dr("TimeSheetNo").ToString
            oSheet.Cells(6 + i, 6) = dr("MobileTel").ToString

            Dim drOps As DataRow
            ' The home number comes from the contact record, not from the time row; with no match
            ' the cell stays empty.
            drOps = Datasource.FindContact(dr("OperativeId"))
            If Not drOps Is Nothing Then
                oSheet.Cells(6 + i, 7) = drOps("HomeTel").ToString
            End If

            oSheet.Cells(6 + i, 8) = dr("HoursofWork").ToString
            oSheet.Cells(6 + i, 9) = dr("BasicPay").ToString
            oSheet.Cells(6 + i, 10) = dr("BasicCharge").ToString
            oSheet.Cells(6 + i, 11) = dr("CompanyName").ToString
            i = i + 1
        Next
        oExcel.DisplayAlerts = True

    End Sub

#End Region

 
End Class
