Imports System.Reflection
Imports ControlForms
Imports Crownwood.DotNetMagic.Controls

Public Class ControlFormsTests
    Implements IDisposable

    Private ReadOnly Sunday As Date = ThisSunday()
    Private main As ControlMain

    Private Shared Function ThisSunday() As Date
        Dim today = Date.Today
        Return today.AddDays((7 - CInt(today.DayOfWeek)) Mod 7)
    End Function

    Public Sub New()
        TestHost.ResetDatabase()
        Exec("INSERT INTO Users (UserId, Username, ShortUser) VALUES ('U1', 'Admin', 'ADM'), ('U2', 'Ann', 'ANN')")
        Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, CompanyId, Company, JobTitle, MobileTel) VALUES " &
             "('CL1', 1, 'Helen Brooks', 'CO1', 'Northgate', 'Manager', ''), ('CA1', 2, 'Dan Hughes', '', '', 'Joiner', '07700 1')")
        Exec("INSERT INTO Candidates (ContactId, PayRollNo) VALUES ('CA1', 'PR1')")
        Contract("C1", "Admin", "Northgate", "Cover")
        Contract("C2", "Ann", "Riverside", "Groundworks")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If main IsNot Nothing AndAlso Not main.IsDisposed Then CloseDialogs(Sub() main.Close(), Function(f) DialogResult.No)
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is RSHost.ContactWindow Then f.Dispose()
        Next
    End Sub

    Private Shared Sub Contract(id As String, user As String, company As String, description As String)
        Exec("INSERT INTO Contracts2 (ContractId, ClientId, CompanyId, CompanyName, Description, Username) VALUES (@p0, 'CL1', 'CO1', @p1, @p2, @p3)", id, company, description, user)
    End Sub

    Private Shared Sub Booking(id As String, contract As String, operative As String, week As Date, Optional startDate As Object = Nothing, Optional endDate As Object = Nothing, Optional mon As Boolean = False)
        Exec("INSERT INTO OperativesTime (Id, ContractId, OperativeId, OperativeName, MobileTel, WeekEnding, StartDate, EndDate, Mon, BasicPay, BasicHours) " &
             "VALUES (@p0, @p1, @p2, @p3, '07700 1', @p4, @p5, @p6, @p7, 9.5, 30)", id, contract, operative, "Op " & operative, week,
             If(startDate, DBNull.Value), If(endDate, DBNull.Value), mon)
    End Sub

    ''' <summary>Starts the host on the test database and ControlForms as RSHost.exe does.</summary>
    Private Function Open(Optional login As String = "Admin", Optional showAvailability As Boolean = True) As ControlMain
        Dim settings = NewSettings(login)
        settings.ShowAvailability = showAvailability
        TestHost.Start(settings)
        main = DirectCast(RSHost.Host.StartAddIn("ControlForms", Nothing), ControlMain)
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>A private or Friend member (field or property) of one of the add-in's forms.</summary>
    Private Shared Function Member(Of T)(target As Object, name As String) As T
        Dim type = target.GetType()
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        While type IsNot Nothing
            Dim p = type.GetProperty(name, flags)
            If p IsNot Nothing Then Return DirectCast(p.GetValue(target), T)
            Dim f = type.GetField(name, flags)
            If f IsNot Nothing Then Return DirectCast(f.GetValue(target), T)
            type = type.BaseType
        End While
        Throw New MissingMemberException(name)
    End Function

    Private Shared Sub Handle(target As Object, name As String, ParamArray args() As Object)
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    Private Function Panel() As ContractPanel
        Return Member(Of ContractPanel)(main, "ContractPanel")
    End Function

    Private Function Tree() As TreeView
        Return Member(Of TreeView)(Panel(), "TreeView1")
    End Function

    Private Function Pages() As TabPageCollection
        Return Member(Of TabGroupLeaf)(main, "leaf2").TabPages
    End Function

    Private Function NodeTexts() As String
        Dim texts As New List(Of String)
        For Each node As TreeNode In Tree().Nodes
            texts.Add(node.Text)
            For Each company As TreeNode In node.Nodes
                texts.Add(company.Text & ": " & String.Join(", ", company.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)))
            Next
        Next
        Return String.Join(" | ", texts)
    End Function

    Private Function Button(name As String) As ToolStripItem
        Return Member(Of ToolStripItem)(main, name)
    End Function

    <Fact>
    Public Sub Opening_ShowsTheUsersContractsThisWeekAndTheHelpSheet()
        Dim status As New List(Of String)
        Dim listen As SoldeTec.Application.StringEventHandler = Sub(s, e) status.Add(e.Data)
        AddHandler SoldeTec.Application.OnShowStatus, listen
        Try
            Open()
        Finally
            RemoveHandler SoldeTec.Application.OnShowStatus, listen
        End Try
        Assert.Equal("Admin | Northgate: Cover", NodeTexts())
        Assert.Equal("Control Forms Ready", status.Last())
        Assert.True(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
        Assert.Equal(Sunday.ToString("ddd dd MMM yyyy"), Member(Of TextBox)(Panel(), "TextBox1").Text)
        Assert.Equal(New String() {"Admin", "Ann", "All Users"}, Member(Of ToolStripDropDownButton)(main, "ToolStripDropDownButton1").DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
        Assert.NotNull(Pages()("Help"))

        Dim users = Member(Of ToolStripDropDownButton)(main, "ToolStripDropDownButton1")
        users.DropDownItems(2).PerformClick()
        Assert.Equal("All Users | Northgate: Cover | Riverside: Groundworks", NodeTexts())
        users.DropDownItems(1).PerformClick()
        Assert.Equal("Ann | Riverside: Groundworks", NodeTexts())
    End Sub

    <Fact>
    Public Sub WeekButtonsAndCalendar_ChangeTheWeekToItsSunday()
        Open()
        Dim weekText = Member(Of TextBox)(Panel(), "TextBox1")
        Button("ToolStripButton1").PerformClick()
        Assert.Equal(Sunday.AddDays(-7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Assert.True(DirectCast(Button("ToolStripButton1"), ToolStripButton).Checked)
        Button("ToolStripButton3").PerformClick()
        Assert.Equal(Sunday.AddDays(7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Assert.False(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
        ' A Wednesday picked on the calendar selects the Sunday after it; a Sunday itself.
        Dim wednesday = Sunday.AddDays(-11)
        Handle(Panel(), "MonthCalendar1_DateSelected", Nothing, New DateRangeEventArgs(wednesday, wednesday))
        Assert.Equal(Sunday.AddDays(-7).ToString("ddd dd MMM yyyy"), weekText.Text)
        Handle(Panel(), "MonthCalendar1_DateSelected", Nothing, New DateRangeEventArgs(Sunday, Sunday))
        Assert.Equal(Sunday.ToString("ddd dd MMM yyyy"), weekText.Text)
        Assert.True(DirectCast(Button("ToolStripButton2"), ToolStripButton).Checked)
    End Sub
    Private Function Dataset() As DataSet
        Return SoldeTec.Application.ActiveDocument.DataObject.GetDataSet()
    End Function

    Private Function SelectContract(id As String) As TreeNode
        Dim node = Tree().Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(c) c.Nodes.Cast(Of TreeNode)).First(Function(n) CStr(n.Tag) = id)
        Tree().SelectedNode = node
        Return node
    End Function

    Private Function Drop(target As Object, handler As String, data As String) As List(Of String)
        Dim args As New DragEventArgs(New DataObject(DataFormats.CommaSeparatedValue, data), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        Return CloseDialogs(Sub() Handle(target, handler, Nothing, args))
    End Function

    <Fact>
    Public Sub DroppingAClient_CreatesAContractWithItsDefaultsAndOpensIt()
        Open()
        Member(Of ToolStripDropDownButton)(main, "ToolStripDropDownButton1").DropDownItems(2).PerformClick()
        Assert.Equal(New String() {"You must drag in a Client"}, Drop(Panel(), "Treeview1_DragDrop", "0,CA1"))
        Assert.Equal(2, Dataset().Tables("Contracts2").Rows.Count)

        Assert.Equal(New String() {"Contract - Northgate"}, Drop(Panel(), "Treeview1_DragDrop", "0,CL1"))
        Dim row = Dataset().Tables("Contracts2").Select("Description = 'No Job Description'").Single()
        Assert.Equal({"CL1", "Helen Brooks", "Admin", "Active"}, {row("ClientId"), row("DisplayName"), row("Username"), row("Status")})
        Assert.Equal(7.5D, row("StandardHours"))
        Assert.Equal(Sunday, row("CurrentWeekEnd"))
        Assert.Contains("Northgate: Cover, No Job Description", NodeTexts())
        Button("ToolStripButton6").PerformClick()
        Assert.Equal("Admin", Query("SELECT Username FROM Contracts2 WHERE ContractId = @p0", row(0)).Rows(0)(0))
        Assert.Equal("New Contract set up", Query("SELECT Subject FROM LogItems WHERE ItemId = 'CL1'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub TreeMenu_ShowsAndClearsEndDate_DeletesWithBookings_CollapsesAndExpands()
        Exec("UPDATE Contracts2 SET EndDate = @p0", Sunday)
        Booking("B1", "C1", "CA1", Sunday)
        Open()
        SelectContract("C1")
        Dim seen = CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem1").PerformClick(),
            Function(f)
                f.Controls.OfType(Of FlowLayoutPanel).SelectMany(Function(p) p.Controls.OfType(Of Panel)).
                    Single(Function(p) p.Controls(0).Text = "EndDate").Controls.OfType(Of DateTimePicker).Single().Checked = False
                f.Controls.OfType(Of FlowLayoutPanel).SelectMany(Function(p) p.Controls.OfType(Of Button)).Single(Function(b) b.Text = "OK").PerformClick()
                Return DialogResult.OK
            End Function)
        Assert.Equal(New String() {"Contract - Northgate"}, seen)
        Assert.True(Dataset().Tables("Contracts2").Rows.Find("C1").IsNull("EndDate"))

        Member(Of MenuItem)(Panel(), "MenuItem4").PerformClick()
        Assert.False(Tree().Nodes(0).IsExpanded)
        Member(Of MenuItem)(Panel(), "MenuItem5").PerformClick()
        Assert.True(Tree().Nodes(0).Nodes(0).IsExpanded)

        SelectContract("C1")
        CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem3").PerformClick(), Function(f) DialogResult.No)
        Assert.Equal(1, Query("SELECT * FROM OperativesTime").Rows.Count)
        SelectContract("C1")
        seen = CloseDialogs(Sub() Member(Of MenuItem)(Panel(), "MenuItem3").PerformClick(), Function(f) DialogResult.Yes)
        Assert.Equal(New String() {"Are you sure you want to delete this Contract and Operatives?", "Job Cover deleted"}, seen)
        Assert.Equal(0, Query("SELECT * FROM OperativesTime").Rows.Count)
        Assert.Equal(0, Query("SELECT * FROM Contracts2 WHERE ContractId = 'C1'").Rows.Count)
        Assert.Equal("Admin", NodeTexts())
    End Sub
End Class
