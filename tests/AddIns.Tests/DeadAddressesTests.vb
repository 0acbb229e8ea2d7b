Imports System.IO.Compression
Imports System.Reflection
Imports DeadAddresses

''' <summary>What the tests of the mailing-list utilities (DeadAddresses, UnSubscribes) share: a spreadsheet file and
''' the forms driven through their own buttons.</summary>
Public MustInherit Class MailingListTests
    Protected Const FileDialogTitle = "Select a spreadsheet file in xls or xlsx format"

    ''' <summary>Writes a one-sheet .xlsx of text cells (the first row the headings); returns its path.</summary>
    Protected Shared Function Spreadsheet(ParamArray rows As String()()) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xlsx")
        Dim ns = "http://schemas.openxmlformats.org/"
        ' Each row becomes one row element of inline-string cells with no cell references, so
        ' cells are placed by their order alone. SecurityElement.Escape turns ampersands, angle
        ' brackets and quotes into entities, so addresses and notes with those characters stay
        ' well-formed XML text.
        Dim sheet = String.Concat(rows.Select(Function(r) "<row>" & String.Concat(r.Select(Function(v) "<c t=""inlineStr""><is><t>" & Security.SecurityElement.Escape(v) & "</t></is></c>")) & "</row>"))
        ' These three parts chain together: the workbook names Sheet1 with relationship id r1, the
        ' rels part points r1 at worksheets/sheet1.xml, and that sheet holds the rows built above.
        ' Changing an id or a target in one part means changing it in the others.
        Dim parts As New Dictionary(Of String, String) From {
            {"xl/workbook.xml", "<workbook xmlns=""" & ns & "spreadsheetml/2006/main"" xmlns:r=""" & ns & "officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""r1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""" & ns & "package/2006/relationships""><Relationship Id=""r1"" Type=""" & ns & "officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", "<worksheet xmlns=""" & ns & "spreadsheetml/2006/main""><sheetData>" & sheet & "</sheetData></worksheet>"}}
        ' Disposing the archive writes its central directory and closes the file stream. The path
        ' is returned only after that, so the file is complete when the form opens it.
        Using zip As New ZipArchive(File.Create(path), ZipArchiveMode.Create)
            For Each part In parts
                ' In Create mode an archive allows only one open entry at a time. Each entry
                ' stream is therefore closed by its Using block before the next CreateEntry.
                Using writer As New StreamWriter(zip.CreateEntry(part.Key).Open())
                    writer.Write(part.Value)
                End Using
            Next
        End Using
        Return path
    End Function

    ''' <summary>Loads a .csv of address and reason only (contact C1's address), runs it and saves:
    ''' the row is done, C1 reads as expected and its log entry has no note.</summary>
    Protected Shared Sub RunACsvOfAddressAndReason(form As Form, expected As String)
        ' Uses a .csv rather than a spreadsheet, with only two columns and no Note column, so the
        ' loader's other format is exercised.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllLines(path, {"Address,Reason", "ann@x.com,Gone"})
        ' The loader is expected to show exactly one dialog, the file dialog with the caption in
        ' FileDialogTitle.
        Assert.Equal({FileDialogTitle}, LoadFile(form, path))
        ' Button4 runs the update. The empty list means no message box appeared while it ran.
        Assert.Empty(Click(form, "Button4"))
        Assert.Equal({True}, Done(form))
        ' Button1 saves, and the log rows checked below are written by it.
        Assert.Empty(Click(form, "Button1"))
        Assert.Equal(expected, Emails()("C1"))
        ' Single fails unless exactly one log item exists. With HasLogData false and no LogData
        ' rows, the missing Note column has produced no note at all.
        Assert.False(CBool(Query("SELECT HasLogData FROM LogItems").Rows.Cast(Of DataRow).Single()(0)))
        Assert.Equal(0, Query("SELECT * FROM LogData").Rows.Count)
    End Sub

    ''' <summary>Shows the form as the host does and lets its Shown handler run; returns the dialogs seen.</summary>
    Protected Shared Function ShowForm(form As Form) As List(Of String)
        ' Show alone only queues the Shown event. DoEvents pumps the message loop so that handler
        ' runs inside CloseDialogs, which can then record any dialog it raises.
        Return CloseDialogs(Sub()
                                form.Show()
                                Application.DoEvents()
                            End Sub)
    End Function

    Protected Shared Function Click(form As Form, button As String) As List(Of String)
        ' Find with True also searches nested containers and takes the first match. PerformClick
        ' raises Click only when the button is visible and enabled; that is why Delete calls its
        ' handler by reflection instead.
        Return CloseDialogs(Sub() CType(form.Controls.Find(button, True)(0), Button).PerformClick())
    End Function

    ''' <summary>Browse (Button3), then in its file dialog the path typed as the file name, and Open.</summary>
    Protected Shared Function LoadFile(form As Form, path As String) As List(Of String)
        ' The first delegate clicks Browse. The second answers the dialog that appears: it fills
        ' in the name box, presses Open and returns OK as that dialog's result.
        Return CloseDialogs(Sub() CType(form.Controls.Find("Button3", True)(0), Button).PerformClick(),
                            Function(dialog)
                                ' Single requires exactly one control that is exactly a ComboBox,
                                ' not a subclass, with editable DropDown style. A second such box
                                ' in the dialog would make this lookup throw.
                                AllControls(dialog).OfType(Of ComboBox).Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                AllControls(dialog).OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                                Return DialogResult.OK
                            End Function)
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        ' Depth-first: each control comes before its own descendants, so controls inside panels
        ' and group boxes are found too.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Protected Shared Function Status(form As Form) As String
        ' Reads the first status strip item, where the form reports totals such as "Completed: 3
        ' Contacts updated".
        Return CType(form.Controls.Find("StatusStrip1", True)(0), StatusStrip).Items(0).Text
    End Function

    Protected Shared Function Done(form As Form) As Boolean()
        Dim grid = CType(form.Controls.Find("DataGridView1", True)(0), DataGridView)
        ' Returns one Boolean per grid row, in display order, taken from the Done cell. Loaded
        ' rows appear in the same order as in the file.
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells("Done").Value)).ToArray()
    End Function

    Protected Shared Function Emails() As Dictionary(Of String, String)
        Return Query("SELECT ContactId, CONCAT(Email, ' ', Newsletter, ' ', Descriptor) FROM Contacts").Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
    End Function

    Protected Shared Sub AddContact(id As String, email As String, Optional descriptor As Integer = 2, Optional lastName As String = "Smith")
        ' Newsletter always starts at 1 and DisplayName is "Name " plus the id. The Emails and
        ' journal assertions rely on both values.
        Exec("INSERT INTO Contacts (ContactId, Descriptor, DisplayName, LastName, Email, Newsletter) VALUES (@p0, @p1, @p2, @p3, @p4, 1)", id, descriptor, "Name " & id, lastName, email)
    End Sub
End Class

Public Class DeadAddressesTests
    Inherits MailingListTests

    Private Function NewForm() As AddressList
        Dim form As New AddressList
        ' Showing the form on a fresh start must raise no dialog; otherwise the test fails before
        ' any file is loaded.
        Assert.Empty(ShowForm(form))
        Return form
    End Function

    ''' <summary>Delete: its button ("Special!") is hidden in the designer, so its handler is called.</summary>
    Private Function Delete(form As AddressList) As List(Of String)
        ' Looks up Button2_Click by name among non-public instance methods and invokes it with a
        ' null sender. Renaming the handler breaks this lookup, and an exception inside it arrives
        ' wrapped in TargetInvocationException.
        Return CloseDialogs(Sub() form.GetType().GetMethod("Button2_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty}))
    End Function

    <Fact>
    Public Sub MenuItemOpensAddressListForManagersOnly()
        ResetDatabase()
        Start(NewSettings())
        Dim plugin = Activator.CreateInstance(GetType(DeadAddressesMenuPlugin)) ' as Host.StartAddIn creates it
        Dim window As New RSHost.MainWindow
        Try
            window.Show()
            Dim item = window.AddInsMenu.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "DeadAddresses")
            ' As a manager, the item opens the utility window, whose caption is the only dialog
            ' recorded. Answering Cancel closes it.
            Assert.Equal({"Dead E-Mail Address Update V10.0"}, CloseDialogs(Sub() item.PerformClick(), Function(f) DialogResult.Cancel))
            ' Clearing IsManager in the live settings makes the same item show a refusal message
            ' instead of the window.
            CType(SoldeTec.Application.Settings, RSHost.HostSettings).IsManager = False
            Assert.Equal({"You must have Manager permissions to use this utility"}, CloseDialogs(Sub() item.PerformClick()))
        Finally
            ' Closing in Finally keeps a failed assertion from leaving the main window open for
            ' the next test.
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RunMarksLiveContactsDeadAndLogsThemOnSave()
        ResetDatabase()
        AddContact("C1", "ann@x.com")
        ' C2 differs from C1 only in letter case, so it checks that addresses match regardless of
        ' case.
        AddContact("C2", "Ann@X.com", 1)
        AddContact("C3", "bob@x.com")
        ' C4 and C5 already start with "?" and "!", and C6 has Descriptor 99 on another domain.
        ' None of these is expected to change.
        AddContact("C4", "?cat@x.com")
        AddContact("C5", "!dan@x.com")
        AddContact("C6", "ann@z.com", 99)
        Start(NewSettings())
        Using form = NewForm()
            ' Bob's reason is 600 characters long and his note is a single space. Both matter for
            ' the log checks after Save.
            Assert.Equal({FileDialogTitle}, LoadFile(form, Spreadsheet({"Address", "Reason", "Note"}, {"ann@x.com", "Bounced", "Box closed"}, {"bob@x.com", New String("r"c, 600), " "},
                                                   {"?cat@x.com", "Gone", "n"}, {"!dan@x.com", "Gone", "n"})))
            Assert.Empty(Click(form, "Button4"))
            ' Three contacts are updated: C1 and C2 by the first row, whatever their case, and C3
            ' by the second row. The "?" and "!" rows update nothing.
            Assert.Equal("Completed: 3 Contacts updated", Status(form))
            ' Only rows that updated a contact are marked Done, so the two prefixed rows stay
            ' False.
            Assert.Equal({True, True, False, False}, Done(form))
            ' Updated contacts gain a leading "!" and Newsletter 0, and keep their Descriptor. C6,
            ' with another domain and Descriptor 99, stays as it was.
            Assert.Equal(New Dictionary(Of String, String) From {{"C1", "!ann@x.com 0 2"}, {"C2", "!Ann@X.com 0 1"}, {"C3", "!bob@x.com 0 2"},
                         {"C4", "?cat@x.com 1 2"}, {"C5", "!dan@x.com 1 2"}, {"C6", "ann@z.com 1 99"}}, Emails())
            ' Running writes no log rows; they appear only after Button1 saves.
            Assert.Equal(0, Query("SELECT * FROM LogItems").Rows.Count)
            Assert.Empty(Click(form, "Button1"))
            ' Saving also closes the form, which disposes it.
            Assert.True(form.IsDisposed)
        End Using
        Dim logs = Query("SELECT i.ItemId, i.Subject, i.HasLogData, d.Data FROM LogItems i LEFT JOIN LogData d ON d.LogDataId = i.LogDataId ORDER BY i.ItemId")
        ' One log item per updated contact. ItemId carries the contact id, so ordering by it gives
        ' C1, C2, C3.
        Assert.Equal({"C1", "C2", "C3"}, logs.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal("E-Mail address ann@x.com is not available." & Environment.NewLine & "Reason: Bounced", logs.Rows(0)(1))
        Assert.Equal({True, True, False}, logs.Rows.Cast(Of DataRow).Select(Function(r) CBool(r(2))))
        ' C1 and C2 share the note "Box closed". The blank note leaves C3 with no LogData, so the
        ' LEFT JOIN yields DBNull, whose ToString is empty.
        Assert.Equal({"Box closed", "Box closed", ""}, logs.Rows.Cast(Of DataRow).Select(Function(r) r(3).ToString))
        ' The 600-character reason makes C3's subject longer than allowed, and it is stored cut to
        ' exactly 500 characters.
        Assert.Equal(500, logs.Rows(2)(1).ToString.Length)
        ' Two LogData rows exist, one for each contact whose note was not blank.
        Assert.Equal(2, Query("SELECT * FROM LogData").Rows.Count)
    End Sub

    <Fact>
    Public Sub RunSavesLogsInBatchesOf100()
        ResetDatabase()
        Exec("INSERT INTO Contacts (ContactId, Descriptor, Email, Newsletter) SELECT CONCAT('B', seq), 2, CONCAT('b', seq, '@x.com'), 1 FROM seq_1_to_101")
        Start(NewSettings())
        Using form = NewForm()
            Dim rows = Enumerable.Range(1, 101).Select(Function(n) New String() {"b" & n & "@x.com", "Bounced", "note"})
            Assert.Equal({FileDialogTitle}, LoadFile(form, Spreadsheet({New String() {"Address", "Reason", "Note"}}.Concat(rows).ToArray())))
            Assert.Empty(Click(form, "Button4"))
            Assert.Equal("Completed: 101 Contacts updated", Status(form))
            ' Log items are flushed in batches of 100 while the run goes on, so after Run the
            ' first full batch of 100 is stored. The remaining 1 waits for Save: 101 = 100 + 1.
            Assert.Equal(100, Query("SELECT * FROM LogItems").Rows.Count)
            Assert.Empty(Click(form, "Button1"))
        End Using
        ' After Save, every one of the 101 log items joins to its own LogData row, since each file
        ' row carries the note "note".
        Assert.Equal(101, Query("SELECT * FROM LogItems i JOIN LogData d ON d.LogDataId = i.LogDataId").Rows.Count)
    End Sub

    <Fact>
    Public Sub ACsvOfAddressAndReasonOnlyLoadsAndLogsNoNote()
        ResetDatabase()
        AddContact("C1", "ann@x.com")
        Start(NewSettings())
        Using form = NewForm()
            RunACsvOfAddressAndReason(form, "!ann@x.com 0 2")
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSetsDescriptor99OnExactMatchesWithJournalEntry()
        ResetDatabase()
        ' C1's last name contains an apostrophe, which must reach the journal Text unchanged.
        AddContact("C1", "eve@x.com", 1, "O'Neil")
        AddContact("C2", "eve@x.com.au")
        Start(NewSettings())
        Using form = NewForm()
            Assert.Equal({FileDialogTitle}, LoadFile(form, Spreadsheet({"Address", "Reason", "Note"}, {"eve@x.com", "Duplicate", ""})))
            Assert.Empty(Delete(form))
            ' The status names deleted contacts, not updated ones, and counts only C1.
            Assert.Equal("Completed: 1 Contacts deleted", Status(form))
        End Using
        ' Delete leaves the address and Newsletter alone and only sets Descriptor to 99.
        Assert.Equal("eve@x.com 1 99", Emails()("C1"))
        Assert.Equal("eve@x.com.au 1 2", Emails()("C2"))
        Dim journal = Query("SELECT EventDate, Event, Username, Text, Value, EntityId, Name FROM Journal").Rows
        Assert.Equal(1, journal.Count)
        ' ItemArray compares by position, so the column order of the SELECT above must match. CObj
        ' makes this an Object array, so the date, integers and strings are each compared by
        ' value.
        Assert.Equal({CObj(Date.Today), 17, "Admin", "O'Neil", 1, "C1", "Name C1"}, journal(0).ItemArray)
    End Sub

    <Fact>
    Public Sub RunOrDeleteWithoutFileSaysNoData()
        ResetDatabase()
        AddContact("C1", "ann@x.com")
        Start(NewSettings())
        Using form = NewForm()
            ' With no file loaded, both Run and Delete stop with the same message. C1's unchanged
            ' line below shows that nothing was written.
            Assert.Equal({"There is no data available"}, Click(form, "Button4"))
            Assert.Equal({"There is no data available"}, Delete(form))
        End Using
        Assert.Equal("ann@x.com 1 2", Emails()("C1"))
    End Sub
End Class
