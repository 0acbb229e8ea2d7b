' Hosts the control-forms window, where the user picks a week ending, browses contracts and opens
' each contract's operative timesheet as a tab. On load it builds a two-pane tab layout with the
' contracts panel on the left and a forms leaf on the right that holds Help and all opened forms.
' It also creates one CFController whose events (date changed, contract clicked or deleted, save
' requested) route back into this class. Changing the week saves pending edits and merges that
' week's OperativesTime rows into the single shared DataSet, which the tabs, printing, Excel and
' XML exports all read. Option Compare Text makes the string comparisons here case-insensitive,
' including the checks on tab titles, "All Users" and the Admin login.
Option Compare Text

Partial Public Class ControlMain

    ''' <summary>
    ''' Typed as Object, so EndEdits, Save, GetDataSet, DeleteTempFiles and Dispose are resolved
    ''' late, at run time.
    ''' </summary>
    Private Datasource As Object
    ''' <summary>
    ''' Shared DataSet holding the Contracts2 and OperativesTime tables; its HasChanges decides
    ''' whether each save path writes anything.
    ''' </summary>
    Private dsData As DataSet
    ''' <summary>
    ''' Username prefix used in LIKE filters with a trailing *, so an empty string (All Users)
    ''' matches every contract.
    ''' </summary>
    Private currentUser As String

    ''' <summary>
    ''' Assigned in Load to the right-hand leaf's tab control, the same control that leaf2.TabPages
    ''' adds to.
    ''' </summary>
    Private WithEvents TabControl1 As Crownwood.DotNetMagic.Controls.TabControl
    Private leaf1 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private leaf2 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private FormsPanel As Crownwood.DotNetMagic.Controls.TabGroupSequence
    Private ContractForm As Crownwood.DotNetMagic.Controls.TabGroupSequence
    Private ContractPanel As ContractPanel

    Public Event DateSelected(ByVal dt As Date)
    ''' <summary>
    ''' Week currently loaded; new contract tabs, prints and the Excel export all use it.
    ''' </summary>
    Private weekEnding As Date
    ''' <summary>
    ''' Today's week ending, captured once at load; OnDateChanged compares against it to check the
    ''' previous, current or next button.
    ''' </summary>
    Private thisWeekEnd As Date
    Private bSaveChanges As Boolean
    ''' <summary>
    ''' Ids of contracts that have an open tab; the matching TabPage.Text carries the same Id, so
    ''' the two must be added and removed together.
    ''' </summary>
    Private alTabs As New ArrayList
    ''' <summary>
    ''' Created on the first template print and reused afterwards.
    ''' </summary>
    Private PrintObj As PrintForm
    Private fileName As String
    Private Controller As CFController

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ControlMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim row As DataRow
        Dim minHeight As Integer
        Try

            ' One drop-down item per user plus "All Users"; all of them share OnUserSelected,
            ' which reads the clicked item's text.
            For Each row In SoldeTec.Application.CustomTables.Tables("Users").Rows
                ToolStripDropDownButton1.DropDownItems.Add(row("Username"), My.Resources.interviews, AddressOf OnUserSelected)
            Next
            ToolStripDropDownButton1.DropDownItems.Add("All Users", My.Resources.interviews, AddressOf OnUserSelected)
            ' Only the Admin login sees the XML export button.
            If SoldeTec.Application.LoginName <> "Admin" Then ToolStripButton8.Visible = False
            Me.TabbedGroups1.BringToFront()
            'use this to filter out desginer control
            Me.TabbedGroups1.RootSequence.Clear()
            TabbedGroups1.RootDirection = Crownwood.DotNetMagic.Common.LayoutDirection.Horizontal
            ' The first entry of the cleared root becomes the left-hand contracts pane; a failed
            ' cast here lands in the Catch below.
            leaf1 = DirectCast(Me.TabbedGroups1.RootSequence(0), Crownwood.DotNetMagic.Controls.TabGroupLeaf)
            leaf1.TabControl.HideTabsMode = Crownwood.DotNetMagic.Controls.HideTabsModes.ShowAlways

            ' Starts filtered to the logged-in user until another user is picked from the
            ' drop-down.
            currentUser = SoldeTec.Application.LoginName
            'create an instance of the Controller
            Controller = New CFController

            'set up the data objects
            Datasource = SoldeTec.Application.ActiveDocument.DataObject
            Datasource.ParentObject = Me
            dsData = Datasource.GetDataSet

            'add tab panels and form panels
            ContractPanel = New ContractPanel(Controller)
            ' Controller events route back into this form: date changes reload the week, clicks
            ' open tabs, deletions close them and save requests run SaveData.
            AddHandler Controller.OnDateChanged, AddressOf OnDateChanged
            AddHandler Controller.OnContractClicked, AddressOf OnContractClicked
            AddHandler Controller.OnContractDeleted, AddressOf OnContractDeleted
            AddHandler Controller.OnSaveData, AddressOf SaveData

            leaf1.TabPages.Add(New Crownwood.DotNetMagic.Controls.TabPage("Contracts", ContractPanel))

            ' The right-hand side is a new sequence with a single leaf, which holds Help and every
            ' form tab opened later.
            FormsPanel = Me.TabbedGroups1.RootSequence.AddNewSequence()
            leaf2 = FormsPanel.AddNewLeaf()


            ' Both panes take the group's current height as their minimum height.
            minHeight = Me.TabbedGroups1.Height


            leaf1.MinimumSize = New System.Drawing.Size(176, minHeight)
            FormsPanel.MinimumSize = New System.Drawing.Size(150, minHeight)
            ' The contracts pane gets Space 0 and the forms pane 100, so the extra width goes to
            ' the forms side while the left pane keeps its 176-pixel minimum.
            leaf1.Space = 0
            FormsPanel.Space = 100

            Me.TabbedGroups1.RootSequence.Reposition()

            ' Locks the arrangement once the panes are sized and positioned.
            Me.TabbedGroups1.LayoutLock = True
            TabControl1 = leaf2.TabControl


            'set up the help tab
            Dim wbh As New RichTextBox
            wbh.Dock = DockStyle.Fill
            wbh.BorderStyle = BorderStyle.None
            wbh.ReadOnly = True
            wbh.BackColor = System.Drawing.SystemColors.Window
            leaf2.TabPages.Add(New Crownwood.DotNetMagic.Controls.TabPage("Help", wbh))
            ' The help text is loaded only if the RTF file is present; otherwise the Help tab
            ' stays blank.
            If System.IO.File.Exists("C:\Program Files (x86)\EVRORO\RSAddIns2\rscontrolsheet.rtf") Then
                wbh.LoadFile("C:\Program Files (x86)\EVRORO\RSAddIns2\rscontrolsheet.rtf", RichTextBoxStreamType.RichText)
            End If

            'setup the templates list
            Dim TemplateFileList As ArrayList = SoldeTec.Application.DataService.DataFiles.GetTemplatesList("ControlForms")
            ' Each template name becomes a report menu item; OnFileSelected passes the clicked
            ' item's text to the printer. A Nothing list leaves the menu empty.
            ContextMenu2.MenuItems.Clear()
            If Not TemplateFileList Is Nothing Then
                For Each TemplateFileName As String In TemplateFileList
                    ContextMenu2.MenuItems.Add(TemplateFileName, AddressOf OnFileSelected)
                Next
            End If

            'show the calendar
            weekEnding = Me.ContractPanel.GetWeekEnd(Date.Today)
            thisWeekEnd = weekEnding
            Controller.DateChanged(weekEnding)
            ' Close requests go to OnTabPageClose, which decides whether the page really closes.
            AddHandler TabbedGroups1.PageCloseRequest, AddressOf OnTabPageClose

            SoldeTec.Application.ShowStatus(Me, "Control Forms Ready")
        Catch ex As Exception
            ' Any setup failure is shown in full, and the form stays with whatever layout was
            ' built so far.
            MessageBox.Show(ex.ToString)
        End Try


    End Sub

    Private Sub GetAllData()

    End Sub
    Private Sub GetData()

    End Sub
    ''' <summary>
    ''' Ends pending edits first so in-progress values count in HasChanges, purges blank time rows
    ''' through SaveDataInTabs, and calls Save only when something changed.
    ''' </summary>
    Private Sub SaveData()
        Try
            Datasource.EndEdits()
            Cursor.Current = Cursors.WaitCursor
            Me.SaveDataInTabs()
            If dsData.HasChanges Then
                Datasource.Save()
            End If
            SoldeTec.Application.ShowStatus(Me, "Data Saved at " & Date.Now.ToShortTimeString)
        Catch ex As Net.Sockets.SocketException
            MessageBox.Show("Data service not available")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Cancel stays True on the Exit Sub paths, so fixed tabs never close and summary or operatives
    ''' tabs are removed here directly; only the contract-tab branch reaches the end, where Cancel
    ''' is cleared (even after a caught error) so the library completes the close.
    ''' </summary>
    Protected Sub OnTabPageClose(ByVal tg As Crownwood.DotNetMagic.Controls.TabbedGroups, ByVal e As Crownwood.DotNetMagic.Controls.TGCloseRequestEventArgs)
        'trap and deal with the tab close event
        e.Cancel = True
        Try
            Dim pagetext As String
            Dim row As DataRow
            pagetext = e.TabPage.Title
            Select Case pagetext
                Case "Contracts Summary", "Current Operatives"
                    ' Tag holds the page's hosted control, which is disposed before the page is
                    ' taken out.
                    e.TabPage.Tag.Dispose()
                    TabControl1.TabPages.Remove(e.TabPage)
                    Exit Sub
                Case "Help", "Contracts", "Data"
                    'do nothing
                    Exit Sub
                ' Any other title is a contract tab whose Tag is the ListOperatives created in
                ' OnContractClicked.
                Case Else
                    Dim ArrayHoldOperatives As New ArrayList
                    'save any changes
                    CType(e.TabPage.Tag, ListOperatives).UpdateAvailability()
                    If Not e.TabPage.Tag Is Nothing Then

                        ' Rows whose first column is null are collected first and deleted
                        ' afterwards, because deleting while enumerating Rows would change the
                        ' collection mid-loop.
                        For Each row In dsData.Tables("OperativesTime").Rows()
                            If row.RowState <> DataRowState.Deleted Then
                                If IsDBNull(row(0)) Then
                                    ArrayHoldOperatives.Add(row)
                                End If
                            End If
                        Next
                        For Each row In ArrayHoldOperatives
                            row.Delete()
                        Next
                        ' The tab's Text holds the contract Id, so removing it from alTabs lets
                        ' the same contract be opened again.
                        alTabs.Remove(e.TabPage.Text)
                        'deal with any changes by calling the tab page close sub
                        e.TabPage.Tag.close()
                    End If
                    e.TabPage.Dispose()
                    ' Hands saving to the controller; the controller's OnSaveData event is wired
                    ' to SaveData in Load.
                    Controller.SaveData()
            End Select


        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        e.Cancel = False
    End Sub
    ''' <summary>
    ''' For every contract tab in the forms leaf, pushes availability into the data, then deletes
    ''' OperativesTime rows with a null first column; fixed-title tabs are skipped.
    ''' </summary>
    Private Sub SaveDataInTabs()
        Dim tabPage As Crownwood.DotNetMagic.Controls.TabPage
        For Each tabPage In leaf2.TabPages
            Select Case tabPage.Title
                Case "Contracts Summary", "Current Operatives", "Help", "Contracts", "Data"
                    'do nothing
                Case Else
                    Dim ArrayHoldOperatives As New ArrayList
                    Dim row As DataRow
                    'save any changes
                    CType(tabPage.Tag, ListOperatives).UpdateAvailability()
                    If Not tabPage.Tag Is Nothing Then

                        ' The purge covers the whole OperativesTime table, not only this tab's
                        ' contract, so it repeats once per open contract tab.
                        For Each row In dsData.Tables("OperativesTime").Rows()
                            If row.RowState <> DataRowState.Deleted Then
                                If IsDBNull(row(0)) Then
                                    ArrayHoldOperatives.Add(row)
                                End If
                            End If
                        Next
                        For Each row In ArrayHoldOperatives
                            row.Delete()
                        Next
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Looks the contract up by the Contracts2 primary key; an unknown Id returns silently without
    ''' opening anything.
    ''' </summary>
    Private Sub OnContractClicked(ByVal Id As String)
        Try
            Dim drContract As DataRow = dsData.Tables("Contracts2").Rows.Find(Id)
            If drContract Is Nothing Then
                Exit Sub
            End If
            ' Already open: the existing tab is selected by its title, e.g. company "North" and
            ' description "Roofing" give "North - Roofing".
            If alTabs.Contains(Id) Then leaf2.TabControl.TabPages(drContract("CompanyName") + " - " + drContract("Description").ToString).Selected = True : Exit Sub
            alTabs.Add(Id)
            'call the form 
            Dim Details As New ListOperatives(Id, weekEnding, Controller)
            Dim tp As New Crownwood.DotNetMagic.Controls.TabPage(drContract("CompanyName").ToString + " - " + drContract("Description").ToString, Details)

            tp.Tag = Details
            ' Text holds the Id while Title shows the name, which is how OnContractDeleted and
            ' OnTabPageClose find the contract.
            tp.Text = Id
            leaf2.TabPages.Add(tp)
            tp.Selected = True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the first tab whose Text equals the deleted Id; the Exit For also stops the loop
    ''' right after the collection changes.
    ''' </summary>
    Private Sub OnContractDeleted(ByVal Id As String)
        Dim tabPage As Crownwood.DotNetMagic.Controls.TabPage
        For Each tabPage In TabControl1.TabPages
            If tabPage.Text = Id Then
                alTabs.Remove(tabPage.Text)
                tabPage.Tag.close()
                TabControl1.TabPages.Remove(tabPage)
                tabPage.Dispose()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' sender is late-bound and its text drives the filter; "All Users" becomes an empty string,
    ''' which the LIKE filters match against every username.
    ''' </summary>
    Private Sub OnUserSelected(ByVal sender As Object, ByVal e As EventArgs)
        If sender.text = "All Users" Then
            currentUser = ""
        Else
            currentUser = sender.text.trim
        End If
        Controller.UserSelected(currentUser) 'raise the Event to reload Data
    End Sub
    ''' <summary>
    ''' Checks the button whose week matches dt: thisWeekEnd-7 checks button 1, thisWeekEnd button
    ''' 2, thisWeekEnd+7 button 3; any other date leaves all three cleared.
    ''' </summary>
    Private Sub OnDateChanged(ByVal dt As Date)
        Try
            ToolStripButton1.Checked = False
            ToolStripButton2.Checked = False
            ToolStripButton3.Checked = False
            Dim xfilter As String
            Select Case dt
                Case thisWeekEnd
                    ToolStripButton2.Checked = True
                Case thisWeekEnd.AddDays(-7)
                    ToolStripButton1.Checked = True
                Case thisWeekEnd.AddDays(7)
                    ToolStripButton3.Checked = True
            End Select
            Cursor.Current = Cursors.WaitCursor
            ' Pending edits are saved before the new week's rows are merged in.
            If dsData.HasChanges Then
                Datasource.EndEdits()
                Datasource.Save()
            End If
            weekEnding = dt
            ' The filter date is written as yyyy-MM-dd. Merge adds or overlays rows but never
            ' removes them, so weeks loaded earlier stay in dsData.
            xfilter = String.Format("WeekEnding = '{0}'", weekEnding.ToString("yyyy-MM-dd"))
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("OperativesTime", xfilter))

            ' Tells the controller that the new week's time rows are in place.
            Controller.OperativesInput()
        Catch ex As Net.Sockets.SocketException
            MessageBox.Show("Data service not available")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the window may close. With no changes it closes straight away. With
    ''' changes it asks only if QueryOnClose is set (otherwise Yes); Yes saves then closes, No
    ''' discards and closes, and Cancel returns False and leaves everything open.
    ''' </summary>
    Public Function CloseQuery() As Boolean
        Dim QueryResult As DialogResult
        Datasource.EndEdits()
        If Not dsData.HasChanges Then
            CloseDown()
            Return True
        Else
            QueryResult = DialogResult.Yes
            If SoldeTec.Application.Settings.QueryOnClose Then QueryResult = MessageBox.Show("Do you want to save changes ?", "Control Forms", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case QueryResult
                Case DialogResult.Yes
                    SaveDataInTabs()
                    Datasource.save()
                    CloseDown()
                    Return True
                Case DialogResult.No
                    bSaveChanges = False
                    CloseDown()
                    Return True
                Case DialogResult.Cancel
                    bSaveChanges = False
                    Return False
            End Select
        End If
    End Function
    ''' <summary>
    ''' Tears down in order: panel, layout, temp files, then the data object, which is set to
    ''' Nothing. This must be the last call, since every other method uses Datasource or dsData.
    ''' </summary>
    Private Sub CloseDown()
        ContractPanel.Close()
        Me.TabbedGroups1.Dispose()
        Datasource.DeleteTempFiles()
        Datasource.Dispose()
        Datasource = Nothing
    End Sub

    ''' <summary>
    ''' Prints one form per contract matching the user prefix, sorted by company name, passing
    ''' column 0 (the contract key), the loaded week and the clicked template name.
    ''' </summary>
    Private Sub OnFileSelected(ByVal sender As Object, ByVal e As EventArgs)
        If PrintObj Is Nothing Then
            PrintObj = New PrintForm
        End If
        Dim dv As New DataView(dsData.Tables("Contracts2"))
        dv.Sort = "CompanyName ASC"
        ' EscapeLikeValue escapes the user text for the LIKE pattern, and the trailing * makes it
        ' a prefix match.
        dv.RowFilter = String.Format("Username LIKE '{0}*'", ContractPanel.EscapeLikeValue(currentUser))

        Dim drv As DataRowView
        For Each drv In dv
            PrintObj.Print(drv.Item(0), weekEnding, sender.text)
        Next
        dv.Dispose()
    End Sub
    ''' <summary>
    ''' Saves pending edits, refreshes the week's time rows, then fills a visible copy of the Excel
    ''' template with one block per active contract that has time rows for the week.
    ''' </summary>
    Private Sub ExcelAccounts()
        Try
            If dsData.HasChanges Then
                Datasource.EndEdits()
                Datasource.Save()
            End If
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("OperativesTime", String.Format("WeekEnding = '{0}'", weekEnding.ToString("yyyy-MM-dd"))))
            'check Excel template exists
            If Not System.IO.File.Exists("C:\Program Files (x86)\EVRORO\RSAddIns2\controlexcel.xls") Then MessageBox.Show("The required Excel template file was not found") : Exit Sub
            Dim xlApp As Excel.Application = CType(CreateObject("Excel.Application"), Excel.Application)
            Dim xlworkbook As Excel.Workbook
            Dim xlWorkSheet As Excel.Worksheet
            xlworkbook = xlApp.Workbooks.Open("C:\Program Files (x86)\EVRORO\RSAddIns2\controlexcel.xls")
            xlWorkSheet = xlworkbook.Worksheets(1)
            xlWorkSheet.Name = "Week Ending " & weekEnding.ToLongDateString
            xlApp.Visible = True
            'format the workbook sheet

            Dim i As Int32 = 0
            Dim values(500, 15)
            Dim x As Int32
            Dim y As Int32
            For y = 0 To 14
                For x = 0 To 500
                    values(x, y) = ""
                Next
            Next
            Dim rowcounter As Integer = 5
            Dim rowstart As String = "A5"

            xlWorkSheet.Range("A1").Value = "W/E " & weekEnding.ToShortDateString
            ' Row 5 of the template is the block format; it is pasted at the start of each block,
            ' which leaves it on the clipboard until the Clear at the end.
            xlWorkSheet.Range("A5").EntireRow.Copy()


            Dim dv As New DataView(dsData.Tables("Contracts2"))
            dv.RowFilter = String.Format("Username LIKE '{0}*'", ContractPanel.EscapeLikeValue(currentUser))
            dv.Sort = "CompanyName ASC"
            Dim drv As DataRowView
            Dim dt As Date
            For Each drv In dv
                ' A contract with no EndDate gets a far-future end, so it is always treated as
                ' still running.
                If drv.Row.IsNull("EndDate") Then
                    dt = Date.Parse("1 Jan 2030 00:00:00")
                Else
                    dt = drv("EndDate")
                End If
                If dt > weekEnding Then
                    ' The range covers the whole weekEnding day, so stored values that carry a
                    ' time of day still match.
                    Dim rows As DataRow() = dsData.Tables("OperativesTime").Select(String.Format("ContractId = '{0}' AND WeekEnding >= '{1}T00:00:00' AND Weekending <= '{1}T23:59:59'", drv.Item(0), weekEnding.ToString("yyyy-MM-dd")))


                    'build the data array
                    If rows.Length > 0 Then
                        xlWorkSheet.Range(rowstart).EntireRow.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)


                        Dim SiteName As String = ""
                        ' SiteName and ClientAccount are optional columns; each is added to the
                        ' header only when the column exists and is not empty.
                        If dsData.Tables("Contracts2").Columns.Contains("SiteName") Then
                            If drv("SiteName").ToString <> "" Then
                                SiteName = "    [Site:  " & drv("SiteName").ToString & "]"
                            End If
                        End If
                        Dim ClientAccount As String = ""
                        If dsData.Tables("Contracts2").Columns.Contains("ClientAccount") Then
                            If drv("ClientAccount").ToString <> "" Then
                                ClientAccount = "    [Account:  " & drv("ClientAccount").ToString & "]"
                            End If
                        End If

                        values(0, 0) = drv("CompanyName") + " - " + drv("Description") + SiteName + ClientAccount

                        ' Only the top-left cell of the single-cell range receives the array's
                        ' first element, so this writes just the header text.
                        xlWorkSheet.Range(rowstart).Value = values
                        'now hande the details line by line
                        Dim rowcount As Integer = 2
                        Dim rw As DataRow
                        For Each rw In rows
                            values(rowcount, 0) = rw("OperativeName")
                            values(rowcount, 1) = rw("TimeSheetNo").ToString
                            values(rowcount, 2) = rw("PayrollNo").ToString
                            values(rowcount, 3) = rw("BasicPay").ToString
                            values(rowcount, 4) = rw("BasicHours").ToString
                            values(rowcount, 5) = rw("OT1Pay").ToString
                            values(rowcount, 6) = rw("OT1Hours").ToString
                            values(rowcount, 7) = rw("OT2Pay").ToString
                            values(rowcount, 8) = rw("OT2Hours").ToString
                            values(rowcount, 9) = rw("OT3Pay").ToString
                            values(rowcount, 10) = rw("OT3Hours").ToString
                            values(rowcount, 11) = rw("BasicCharge").ToString
                            values(rowcount, 12) = rw("OT1Charge").ToString
                            values(rowcount, 13) = rw("OT2Charge").ToString
                            values(rowcount, 14) = rw("OT3Charge").ToString
                            If dsData.Tables("OperativesTime").Columns.Contains("PayRollNotes") Then
                                values(rowcount, 15) = rw("PayRollNotes").ToString
                            Else
                                values(rowcount, 15) = ""
                            End If

                            rowcount += 1
                        Next

                        ' Example: a block at A5 with 4 operatives gives rowcount 6 and fills rows
                        ' 5 to 10; rowcounter becomes 5+4+3=12, so the next block starts at A12
                        ' after one spare row.
                        xlWorkSheet.Range(rowstart).Resize(rowcount, 16).Value = values
                        rowcounter += rows.Length + 3
                        rowstart = "A" + rowcounter.ToString

                    End If

                End If

            Next
            dv.Dispose()
            xlWorkSheet.Range("A1").Select()
            xlWorkSheet.Range("A1").ColumnWidth = 16

            ' Empties the clipboard left holding the copied format row.
            Clipboard.Clear()

        Catch ex As Net.Sockets.SocketException
            ' Errors are reported, but Excel is already visible and stays open.
            MessageBox.Show("Data service not available")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Goes through Controller.DateChanged like the initial load, so OnDateChanged does the saving
    ''' and reloading.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        'This sub sets the date to the current week
        weekEnding = Me.ContractPanel.GetWeekEnd(Date.Today)
        Controller.DateChanged(weekEnding)
    End Sub

    ''' <summary>
    ''' Next week is counted from today, not from the week on display.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        'This sub deals with next week
        weekEnding = Me.ContractPanel.GetWeekEnd(Date.Today.AddDays(7))
        Controller.DateChanged(weekEnding)
    End Sub


    ''' <summary>
    ''' Only one Current Operatives tab exists: it is reselected if present, otherwise built after
    ''' saving any pending edits.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        If TabControl1.TabPages.Contains(TabControl1.TabPages("Current Operatives")) Then
            leaf2.TabControl.TabPages("Current Operatives").Selected = True
        Else
            Try
                If dsData.HasChanges Then

                    Datasource.EndEdits()
                    Datasource.Save()
                End If
            Catch ex As Net.Sockets.SocketException
                ' A socket failure is only reported; the tab still opens.
                MessageBox.Show("Data Service unavailable")
            End Try
            Dim Details As New CurrentOperatives(weekEnding, Controller, currentUser)
            Dim tp As New Crownwood.DotNetMagic.Controls.TabPage("Current Operatives", Details)

            tp.Tag = Details

            leaf2.TabPages.Add(tp)

            leaf2.TabControl.TabPages("Current Operatives").Selected = True
        End If


    End Sub

    ''' <summary>
    ''' Shows the template menu built in Load at a fixed point under the toolbar.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        'Called to show the reports menu
        Me.ContextMenu2.Show(Me.ToolStrip1, New Point(400, 15))
    End Sub

    ''' <summary>
    ''' The previous week is counted from today, not from the week on display.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        weekEnding = Me.ContractPanel.GetWeekEnd(Date.Today.AddDays(-7))
        Controller.DateChanged(weekEnding)
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        'called to save data
        SaveData()
    End Sub

    ''' <summary>
    ''' Only one Contracts Summary tab exists; it is reselected if present, otherwise built for the
    ''' current user filter.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        'show the contracts summary
        Dim tc As Crownwood.DotNetMagic.Controls.TabControl
        Dim tp As Crownwood.DotNetMagic.Controls.TabPage
        Dim cs As ListContracts
        tc = leaf2.TabControl
        If tc.TabPages.Contains(tc.TabPages("Contracts Summary")) Then
            tc.TabPages("Contracts Summary").Selected = True
            Exit Sub
        Else

            tc = Nothing
            cs = New ListContracts(currentUser, Me.Controller)

            tp = New Crownwood.DotNetMagic.Controls.TabPage("Contracts Summary", cs)
            tp.Tag = cs
            leaf2.TabPages.Add(tp)
            tp.Selected = True


        End If
    End Sub

    ''' <summary>
    ''' ExcelAccounts catches its own errors; this outer handler shows anything that still escapes.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Try
            ExcelAccounts()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Export is offered only to the Admin login.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        'called to generate an export xml data file
        'copy all data from the data server
        Try
            ' Clears the shared dataset and reloads every contract and time row (LIKE '%' matches
            ' all), so the file holds all server data; afterwards dsData holds every week, not
            ' just the loaded one.
            dsData.Clear()
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("Contracts2", "ContractId LIKE '%'"))
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("OperativesTime", "ID LIKE '%'"))
            SaveFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            SaveFileDialog1.AddExtension = True
            If SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                fileName = SaveFileDialog1.FileName
                ' Writes the data only, without an XML schema.
                Me.dsData.WriteXml(fileName, XmlWriteMode.IgnoreSchema)
                MessageBox.Show("Control Forms data exported to " & fileName)
            End If
            SaveFileDialog1.Dispose()
        Catch ex As Exception
            MessageBox.Show("Error in data export " & ex.ToString)
        End Try


    End Sub

End Class
