''' <summary>
''' Drives UnSubscribes.Form1 against the test database, using helpers inherited from
''' MailingListTests to show the form, feed it a spreadsheet through its file dialog, press its
''' buttons and read back each contact's e-mail row. Each test resets the database, seeds contacts
''' and calls Start before creating the form, because the form reads the host as it is set up on the
''' database at that moment. The tests check which addresses a run matches, the log rows present
''' after the save, and how the form reacts to no file or to a LogItems table without LogDataId.
''' </summary>
Public Class UnSubscribesTests
    Inherits MailingListTests

    ''' <summary>
    ''' Callers own the returned form and dispose it through Using; showing it must raise no dialog.
    ''' </summary>
    Private Function NewForm() As UnSubscribes.Form1
        Dim form As New UnSubscribes.Form1
        Assert.Empty(ShowForm(form))
        Return form
    End Function

    <Fact>
    Public Sub RunTurnsNewsletterOffAndLogsOnSave()
        ResetDatabase()
        ' C2 differs from C1 only in letter case and C4 only extends the address, so the expected
        ' results show whole-address, case-insensitive matching: C1 to C3 update and C4 gets no
        ' log row.
        AddContact("C1", "ann@x.com")
        AddContact("C2", "Ann@X.com", 1)
        AddContact("C3", "bob@x.com")
        AddContact("C4", "ann@x.com.au")
        Start(NewSettings())
        Using form = NewForm()
            Assert.Equal({FileDialogTitle}, LoadFile(form, Spreadsheet({"Address", "Reason", "Note"}, {"ann@x.com", "Unsubscribed", "By phone"}, {"bob@x.com", "Unsubscribed", ""}, {"zed@x.com", "Unsubscribed", ""})))
            Assert.Empty(Click(form, "Button4"))
            Assert.Equal("Completed: 3 Contacts updated", Status(form))
            Assert.Equal({True, True, False}, Done(form))
            Assert.Equal(New Dictionary(Of String, String) From {{"C1", "ann@x.com 0 2"}, {"C2", "Ann@X.com 0 1"}, {"C3", "bob@x.com 0 2"}, {"C4", "ann@x.com.au 1 2"}}, Emails())
            Assert.Empty(Click(form, "Button1"))
        End Using
        Dim logs = Query("SELECT i.ItemId, i.Subject, i.HasLogData, d.Data FROM LogItems i LEFT JOIN LogData d ON d.LogDataId = i.LogDataId ORDER BY i.ItemId")
        Assert.Equal({"C1", "C2", "C3"}, logs.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal("E-Mail address bob@x.com has unsubscribed." & Environment.NewLine & "Reason: Unsubscribed", logs.Rows(2)(1))
        Assert.Equal({True, True, False}, logs.Rows.Cast(Of DataRow).Select(Function(r) CBool(r(2))))
        Assert.Equal({"By phone", "By phone", ""}, logs.Rows.Cast(Of DataRow).Select(Function(r) r(3).ToString))
    End Sub

    <Fact>
    Public Sub RunWithCheckBoxPrefixesAddressesButSkipsMarkedOnes()
        ResetDatabase()
        AddContact("C1", "ann@x.com")
        AddContact("C2", "?ann@x.com")
        AddContact("C3", "!bob@x.com")
        Start(NewSettings())
        Using form = NewForm()
            Assert.Equal({FileDialogTitle}, LoadFile(form, Spreadsheet({"Address", "Reason", "Note"}, {"ann@x.com", "Unsubscribed", ""}, {"?ann@x.com", "Unsubscribed", ""}, {"!bob@x.com", "Unsubscribed", ""})))
            ' With CheckBox1 checked a matched address is expected to gain a leading '!', and
            ' addresses already starting with '?' or '!' are left alone, so only C1 counts.
            CType(form.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
            Assert.Empty(Click(form, "Button4"))
            Assert.Equal("Completed: 1 Contacts updated", Status(form))
            Assert.Equal(New Dictionary(Of String, String) From {{"C1", "!ann@x.com 0 2"}, {"C2", "?ann@x.com 1 2"}, {"C3", "!bob@x.com 1 2"}}, Emails())
        End Using
    End Sub

    <Fact>
    Public Sub ACsvOfAddressAndReasonOnlyLoadsAndLogsNoNote()
        ResetDatabase()
        AddContact("C1", "ann@x.com")
        Start(NewSettings())
        Using form = NewForm()
            RunACsvOfAddressAndReason(form, "ann@x.com 0 2")
        End Using
    End Sub

    <Fact>
    Public Sub OpeningOnADatabaseWithoutLogDataIdSaysItNeedsAnUpdateAndCloses()
        ResetDatabase()
        ' The Finally restores the column because schemaLoaded stays set, so later ResetDatabase
        ' calls only truncate tables and would not bring it back.
        Exec("ALTER TABLE LogItems DROP COLUMN LogDataId")
        Try
            Start(NewSettings())
            Dim form As New UnSubscribes.Form1
            ' The single dialog asks for the update, and the form disposes itself after it.
            Assert.StartsWith("Your NW database needs an update", ShowForm(form).Single())
            Assert.True(form.IsDisposed)
        Finally
            Exec("ALTER TABLE LogItems ADD COLUMN LogDataId VARCHAR(50)")
        End Try
    End Sub

    <Fact>
    Public Sub RunWithoutFileSaysNoData()
        ResetDatabase()
        Start(NewSettings())
        Using form = NewForm()
            ' With no file loaded, Button4 raises exactly this one dialog.
            Assert.Equal({"There is no data available"}, Click(form, "Button4"))
        End Using
    End Sub
End Class
