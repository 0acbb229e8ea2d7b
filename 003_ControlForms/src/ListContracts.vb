''' <summary>
''' The Contracts Summary tab: the contracts of a user (all users for ""), by company, following the
''' controller's user changes.
''' </summary>
Public Class ListContracts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The shared controller. New adds a handler to its OnUserSelected, and Disposed removes it
    ''' again, so the controller stops calling into a closed tab.
    ''' </summary>
    Private ReadOnly Controller As CFController
    Private ReadOnly dvContracts As DataView
    Private ReadOnly DataGridView1 As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private ReadOnly Label1 As New Label With {.Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft}
    ''' <summary>
    ''' AutoGenerateColumns is turned off in New, so only these Contracts2 columns appear. Each one
    ''' is bound through a DataPropertyName of the same name.
    ''' </summary>
    Private ReadOnly shownColumns() As String = {"CompanyName", "Description", "DisplayName", "Username", "SiteName",
        "Status", "PurchaseRef", "ClientAccount", "StartDate", "EndDate", "CurrentWeekEnd"}

    Public Sub New(ByVal user As String, ByVal controller As CFController)
        Dim dsData As DataSet = SoldeTec.Application.ActiveDocument.DataObject.GetDataSet
        dvContracts = New DataView(dsData.Tables("Contracts2"))
        dvContracts.Sort = "CompanyName ASC"
        Me.Controller = controller
        Controls.Add(DataGridView1)
        Controls.Add(Label1)
        AddHandler Me.Controller.OnUserSelected, AddressOf OnUserSelected
        DataGridView1.AutoGenerateColumns = False
        For Each name As String In shownColumns
            DataGridView1.Columns.Add(New DataGridViewTextBoxColumn With {.Name = name, .HeaderText = name, .DataPropertyName = name})
        Next
        ' The filter and label are set before the grid is bound, so the grid's first view is
        ' already limited to the given user.
        OnUserSelected(user)
        DataGridView1.DataSource = dvContracts
    End Sub

    Private Sub OnUserSelected(ByVal user As String)
        ' This is a prefix match: "Ann" keeps "Ann" and "Anne", and "" gives the pattern '*',
        ' which lists every user. The name passes through ContractPanel.EscapeLikeValue before it
        ' goes inside the quotes.
        dvContracts.RowFilter = String.Format("Username LIKE '{0}*'", ContractPanel.EscapeLikeValue(user))
        ' The count comes from the filtered view. For example, 3 matching rows for "Ann" read "3
        ' Contracts for Ann".
        Label1.Text = dvContracts.Count.ToString & " Contracts for " & If(user = "", "All Users", user)
    End Sub

    Private Sub ListContracts_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        RemoveHandler Controller.OnUserSelected, AddressOf OnUserSelected
        ' The view is owned by this form, so it is disposed here. The Contracts2 table it reads
        ' stays in the shared dataset.
        dvContracts.Dispose()
    End Sub

End Class
