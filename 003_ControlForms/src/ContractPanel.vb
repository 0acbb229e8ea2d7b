' A Windows Forms panel that loads contracts into a shared dataset, filters them by user name and
' shows them as a tree of companies and their contracts. Load wires the controller's date and user
' events and calls GetContracts, which reloads the Contracts2 table and then notifies the
' controller. The handler for the controller's OnContractDataInput event then reapplies the user
' filter through SetUser, which rebuilds the tree in ShowTree. Option Compare Text makes string
' equality case-insensitive, and Option Strict Off allows the late-bound calls made on Datasource.
Option Compare Text
Option Strict Off
Public Class ContractPanel

    Public Sub New(ByRef eventcontroller As CFController)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        controller = eventcontroller
        ' This subscription is made before Load runs, so the handler is already in place when
        ' Load's GetContracts notifies the controller.
        AddHandler controller.OnContractDataInput, AddressOf OnContractDataInput


    End Sub

    ''' <summary>
    ''' Late-bound object taken from the active document. GetDataset, ParentObject, FindContact and
    ''' CreateLog are resolved only at run time.
    ''' </summary>
    Private Datasource As Object
    ''' <summary>
    ''' The dataset that BindingSource1 views and that the drag-drop and delete handlers edit in
    ''' place.
    ''' </summary>
    Private dsData As DataSet
    ''' <summary>
    ''' An empty value means all users. The root node then reads "All Users", and new contracts take
    ''' the login name.
    ''' </summary>
    Private currentUser As String
    ''' <summary>
    ''' Set from GetWeekEnd at load and from controller date events. It is copied into
    ''' CurrentWeekEnd on contracts created by drag and drop.
    ''' </summary>
    Private weekEnding As Date
    Private parentObject As ControlMain
    Private controller As CFController

    Private Sub ContractPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        currentUser = SoldeTec.Application.LoginName.Trim

        Datasource = SoldeTec.Application.ActiveDocument.DataObject
        dsData = Datasource.GetDataset
        parentObject = Datasource.ParentObject

        ' These handlers are attached here rather than in the constructor, so date and user events
        ' only reach the panel once the form has loaded.
        AddHandler controller.OnDateChanged, AddressOf OnDateSelected
        AddHandler controller.OnUserSelected, AddressOf SetUser

        BindingSource1.DataSource = dsData
        BindingSource1.DataMember = "Contracts2"

        weekEnding = GetWeekEnd(Date.Today)
        TextBox1.Text = weekEnding.ToString("ddd dd MMM yyyy")

        GetContracts()

    End Sub

    Private Sub GetContracts()

        Try
            Cursor.Current = Cursors.WaitCursor
            ' The table is cleared before merging, so contracts removed on the server do not
            ' linger as stale local rows.
            dsData.Tables("Contracts2").Clear()
            dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("Contracts2", "ContractId LIKE '%'"))

            ' This runs only after the table has been refreshed. The panel's own
            ' OnContractDataInput handler then applies the filter and draws the tree.
            controller.ContractDataInput()

        Catch se As System.Net.Sockets.SocketException
            MessageBox.Show("Data Service not available")
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            ' The cursor is restored whether the load succeeds or any of the exceptions above is
            ' shown.
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Builds three levels: one root node (the user, or "All Users"), one node per company, and
    ''' contract leaves. Only the leaves carry a Tag, which holds the row's first column. The open,
    ''' delete and double-click handlers use that Tag as the contract key and ignore nodes whose Tag
    ''' is Nothing.
    ''' </summary>
    Private Sub ShowTree()
        Dim treeCompanyNode As TreeNode
        Dim existcompany As Boolean = False
        Dim rsRowView As DataRowView
        Dim RSNode As TreeNode
        TreeView1.Nodes.Clear()

        ' Because the view is sorted by company, company nodes are created in alphabetical order.
        BindingSource1.Sort = "CompanyName ASC"
        Dim treeparentnode As TreeNode = Nothing
        Dim RSnodeparent As New TreeNode
        RSnodeparent.ForeColor = Color.Blue

        If currentUser = "" Then
            RSnodeparent.Text = "All Users"
        Else
            'add current user
            RSnodeparent.Text = currentUser
        End If
        RSnodeparent.Tag = Nothing
        TreeView1.Nodes.Add(RSnodeparent)

        'cycle through contracts and add any company node not already in the treeview

        If BindingSource1.Count = 0 Then Exit Sub

        TreeView1.BeginUpdate()
        For Each rsRowView In BindingSource1

            RSNode = New TreeNode
            RSNode.Tag = rsRowView(0)
            ' A blank description is written back into the dataset row itself, not only the node
            ' text, so the row becomes modified.
            If rsRowView("Description").ToString = "" Then
                rsRowView("Description") = "No Job Description"
            End If
            RSNode.Text = rsRowView("Description").ToString
            'Check for Company
            existcompany = False

            ' This is a linear search of existing company nodes. Under Option Compare Text, "ACME"
            ' and "Acme" share one node.
            For Each treeCompanyNode In RSnodeparent.Nodes
                If treeCompanyNode.Text = rsRowView("CompanyName").ToString.Trim Then
                    treeparentnode = treeCompanyNode
                    existcompany = True
                    Exit For
                End If
            Next
            If Not existcompany Then
                treeparentnode = New TreeNode
                treeparentnode.Text = rsRowView("CompanyName").ToString.Trim
                treeparentnode.Tag = Nothing
                RSnodeparent.Nodes.Add(treeparentnode)
            End If
            treeparentnode.Nodes.Add(RSNode)
        Next
        ' The count includes the root and company nodes. One root, three companies and seven
        ' contracts make 11 nodes, so the tree is shown collapsed.
        If TreeView1.GetNodeCount(True) > 10 Then
            TreeView1.CollapseAll()
        Else
            TreeView1.ExpandAll()
        End If
        TreeView1.EndUpdate()
        ' Nodes(0) is the root added above, so the root ends up selected.
        If Not TreeView1.Nodes(0) Is Nothing Then
            TreeView1.SelectedNode = TreeView1.Nodes(0)
        End If

    End Sub

    Private Sub OnContractDataInput()
        'Everything has been set up now on the acive datasource
        'so get the data from the local dataset
        'add a datafilter based on the currentUser
        'show users contracts
        SetUser(currentUser)
    End Sub


    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        TextBox1.Text = GetWeekEnd(e.Start).ToString("ddd dd MMM yyyy")
        controller.DateChanged(GetWeekEnd(e.Start)) 'with argument avoids self generated
    End Sub


    ''' <summary>
    ''' Returns the Sunday that ends the week containing dt, keeping dt's time part. A Wednesday
    ''' gets 4 days added and lands on the following Sunday, while a Sunday is returned unchanged.
    ''' </summary>
    Public Function GetWeekEnd(ByVal dt As Date) As Date
        'Returns date ending the week
        Dim wkend As Date
        Select Case dt.DayOfWeek
            Case DayOfWeek.Monday
                wkend = dt.AddDays(6)
            Case DayOfWeek.Tuesday
                wkend = dt.AddDays(5)
            Case DayOfWeek.Wednesday
                wkend = dt.AddDays(4)
            Case DayOfWeek.Thursday
                wkend = dt.AddDays(3)
            Case DayOfWeek.Friday
                wkend = dt.AddDays(2)
            Case DayOfWeek.Saturday
                wkend = dt.AddDays(1)
            Case DayOfWeek.Sunday
                wkend = dt
        End Select
        Return wkend
    End Function
    ''' <summary>
    ''' Receives dates from the controller and only updates the local state and text box. It does
    ''' not call DateChanged again.
    ''' </summary>
    Private Sub OnDateSelected(ByVal dt As Date)
        weekEnding = dt
        TextBox1.Text = dt.ToString("ddd dd MMM yyyy")
    End Sub

    ''' <summary>
    ''' The filter is a prefix match: "jo" matches "john" and "joan". An empty user gives LIKE '*',
    ''' which shows every row with a non-null Username.
    ''' </summary>
    Private Sub SetUser(ByVal user As String)
        currentUser = user
        BindingSource1.Filter = String.Format("Username LIKE '{0}*'", EscapeLikeValue(currentUser))
        ShowTree()
    End Sub

    ''' <summary>
    ''' Makes a value literal inside a DataColumn LIKE filter. Wildcards and brackets are wrapped in
    ''' brackets and single quotes are doubled, so "o'k*" becomes "o''k[*]". Nothing yields an empty
    ''' string.
    ''' </summary>
    Friend Shared Function EscapeLikeValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

    Private Sub Treeview1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        ' Any drag is accepted here; the payload is only checked on drop.
        e.Effect = DragDropEffects.All

    End Sub

    Private Sub Treeview1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        Dim dropItem As DataObject = CType(e.Data, DataObject)
        'Figure out what kind of data the DataObject contains.
        If dropItem.GetDataPresent(DataFormats.CommaSeparatedValue, False) Then
            Dim dropObjects() As String
            ' The comma-separated payload is read as field 0 being a type flag ("0" for a contact)
            ' and field 1 being the contact key passed to FindContact.
            dropObjects = dropItem.GetData(DataFormats.CommaSeparatedValue, False).split(",")
            If dropObjects(0) = "0" Then 'Client is being dropped in
                'Create new contract
                '
                Dim ClientRow, rsRow As DataRow
                Dim NewContract As NewContract
                ClientRow = Me.Datasource.FindContact(dropObjects(1))
                If ClientRow Is Nothing Then Exit Sub
                ' Column 1 of the contact row must equal 1 for the contact to be accepted as a
                ' client.
                If ClientRow(1) <> 1 Then MessageBox.Show("You must drag in a Client") : Exit Sub
                'Data has been checked we have an authenticated client
                'Now get details by creating a new contract to be filled in later
                'Store it with main controller for saving
                rsRow = Me.dsData.Tables("Contracts2").NewRow
                ' The new row gets its key from the factory before any other field is set.
                rsRow(0) = SoldeTec.Application.Factory.GetStringKey
                rsRow("ClientId") = ClientRow(0)
                rsRow("DisplayName") = ClientRow("DisplayName").ToString
                rsRow("CompanyId") = ClientRow("CompanyId").ToString
                rsRow("CompanyName") = ClientRow("Company").ToString
                ' A placeholder keeps the row from forming a blank company node in ShowTree.
                If rsRow("CompanyName") = "" Then rsRow("CompanyName") = "No Company Name"
                rsRow("PurchaseRef") = ""
                rsRow("Location") = ""
                If currentUser = "" Then
                    rsRow("Username") = SoldeTec.Application.LoginName
                Else
                    rsRow("Username") = currentUser
                End If
                rsRow("PayPlan") = 0
                rsRow("StandardHours") = 7.5
                rsRow("Status") = "Active"
                rsRow("Notes") = "Entered on " & Date.Today.ToShortDateString
                rsRow("Description") = ""
                rsRow("InvoicesTo") = ""
                rsRow("ReportTo") = ""
                rsRow("Lastupdate") = Date.Now.Date
                rsRow("SiteName") = ""
                rsRow("ClientAccount") = ""
                rsRow("SiteReference") = ""
                rsRow("Sector") = ""
                rsRow("CurrentWeekEnd") = Me.weekEnding

                rsRow.EndEdit()
                ' The row is added to the table before the log entry and the dialog, so the
                ' NewContract form can find it by its key.
                Me.dsData.Tables("Contracts2").Rows.Add(rsRow)
                Me.Datasource.CreateLog(0, ClientRow(0), "New Contract set up", "", 1, Date.Now, "")
                'Now show the new Contract to be filled in
                NewContract = New NewContract(rsRow(0))
                NewContract.ShowDialog()
                NewContract.Dispose()

                ' The tree is rebuilt after the dialog closes, so edits made in it appear.
                ShowTree()
            End If
        End If

    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub
        If Me.TreeView1.SelectedNode.Tag Is Nothing Then Exit Sub

        ' Root and company nodes have a Nothing Tag and are filtered out above, so only contract
        ' keys reach the controller.
        controller.ContractClicked(TreeView1.SelectedNode.Tag)
    End Sub
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim NewContract As NewContract
        'Show selected contract
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub
        If Me.TreeView1.SelectedNode.Tag Is Nothing Then Exit Sub
        NewContract = New NewContract(TreeView1.SelectedNode.Tag)
        NewContract.ShowDialog()
        NewContract.Dispose()

        ' The tree is rebuilt so that changes made in the dialog are shown.
        ShowTree()
    End Sub
    Private Sub ContractPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        e.Cancel = False
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim contractId As String
        If Me.TreeView1.SelectedNode Is Nothing Then Exit Sub
        If Me.TreeView1.SelectedNode.Tag Is Nothing Then Exit Sub
        contractId = TreeView1.SelectedNode.Tag
        Try
            Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete this Contract and Operatives?", "Delete Contract", MessageBoxButtons.YesNo)
            If result = DialogResult.Yes Then
                Dim existingrows As DataView
                'Load Operatives for contract if any
                Me.dsData.Merge(SoldeTec.Application.DataService.DataServer.SelectFromTable("OperativesTime", String.Format("ContractId = '{0}'", contractId.Replace("'", "''"))))
                existingrows = New DataView(dsData.Tables("OperativesTime"))
                existingrows.RowFilter = String.Format("ContractId = '{0}'", contractId.Replace("'", "''"))
                'Remove operatives time for contract 
                While existingrows.Count <> 0
                    ' The view's default row state leaves out deleted rows, so each Delete shrinks
                    ' Count and the loop ends.
                    existingrows(0).Delete()
                End While

                ' Rows.Find relies on a primary key on Contracts2. If the row is missing, reading
                ' its Description throws, and the catch below shows the error.
                Dim deleteRow As DataRow = dsData.Tables("Contracts2").Rows.Find(contractId)
                Dim desc As String = deleteRow.Item("Description")
                deleteRow.Delete()
                ' Deletions are saved before the tree is rebuilt and before the controller is told
                ' the contract is gone.
                controller.SaveData()
                ShowTree()
                controller.ContractDeleted(contractId)
                MessageBox.Show("Job " & desc & " deleted")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        ' Context-menu command that collapses every node.
        TreeView1.CollapseAll()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Context-menu command that expands every node.
        TreeView1.ExpandAll()
    End Sub
End Class
