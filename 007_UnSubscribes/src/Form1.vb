' A form that reads a spreadsheet of e-mail addresses and marks the matching contacts as
' unsubscribed. When the form is shown, it checks the database schema and caches the contacts
' once. Button3 loads an xls, xlsx or csv file into dsInput and adds a Done flag to each row.
' Button4 then matches column 0 of each row against the cache. For each match it writes
' Newsletter='False' straight to the database and queues a log row in dsData. The queued log rows
' reach the database only when Button1 saves them, after which the form closes.
Imports System.Data.SqlClient
Imports System.IO
Imports ExcelDataReader
Imports AutomationObjectModel
Imports Microsoft.VisualBasic.FileIO
Imports System.Linq

Public Class Form1
    Dim dsInput As DataSet
    Dim dtInput As DataTable
    Dim dtContacts As DataTable
    Dim dsData As DataSet
    Dim tables As New ArrayList
    Dim params As New Hashtable
    Dim count As Integer = 0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' AcceptChanges makes the empty dataset the baseline, so HasChanges and GetChanges in
        ' Button1 see only the log rows that CreateLog adds afterwards.
        dsData = SoldeTec.Application.DataService.DataServer.GetEmptyDataSet
        dsData.AcceptChanges()

        'Format the datagridview control
        With DataGridView1
            .BackgroundColor = Color.WhiteSmoke
            .DefaultCellStyle.BackColor = Color.White
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .GridColor = Color.FromArgb(208, 194, 159)
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ReadOnly = True
            .AllowUserToAddRows = False
        End With
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim dtTest As DataTable = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor

            ' CreateLog writes LogItems.LogDataId, so the form closes at once if the database has
            ' no such column.
            Dim sql As String = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'LogItems' AND COLUMN_NAME='LogDataId'"
            dtTest = SoldeTec.Application.DataService.DataServer.SQLQuery(sql)

            If dtTest.Rows.Count = 0 Then
                MessageBox.Show("Your NW database needs an update to run this utility - Contact Northwind Support on 01632 960 000")
                Me.Close()
                Exit Sub
            End If

            ToolStripStatusLabel1.Text = "Reading all Contact details - please wait"
            Cursor.Current = Cursors.WaitCursor
            ' Contacts whose Email starts with '!' are left out, which are the ones Button4 marks
            ' when CheckBox1 is ticked. A contact marked in an earlier session is therefore not
            ' loaded again.
            dtContacts = SoldeTec.Application.DataService.DataServer.SQLQuery("Select ContactId, Descriptor, DisplayName, LastName, Email From Contacts Where Descriptor <3 AND Email Not Like '!%'")


            Cursor.Current = Cursors.Default
            ToolStripStatusLabel1.Text = "Ready"
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
            If dtTest IsNot Nothing Then dtTest.Dispose()
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Any log rows not yet saved from a previously loaded file are discarded here.
        dsData.Clear()

        OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        OpenFileDialog1.Filter = "Excel Files|*.xls;*.xlsx;*.csv"
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = "Select a spreadsheet file in xls or xlsx format"
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' GetExcelData fills the dsInput field itself, and returns False only when reading throws.
        If GetExcelData(OpenFileDialog1.FileName, Path.GetExtension(OpenFileDialog1.FileName)) = False Then
            OpenFileDialog1.Dispose()
            MsgBox("No data")
            Exit Sub
        End If

        'Add a new column to the dataset
        Dim DoneColumn As New DataColumn
        DoneColumn.ColumnName = "Done"
        DoneColumn.AllowDBNull = True
        DoneColumn.DataType = GetType(Boolean)
        ' Done is appended after the sheet's own columns, so in a two-column sheet it sits at
        ' index 2, which CreateLog checks for.
        dsInput.Tables.Item(0).Columns.Add(DoneColumn)
        For Each row As DataRow In dsInput.Tables.Item(0).Rows
            ' Every row starts as False, so the Done test in Button4 always meets a Boolean value.
            row("Done") = False
        Next

        TextBox1.Text = OpenFileDialog1.FileName
        OpenFileDialog1.Dispose()
        ToolStripStatusLabel1.Text = "Data Input"

        BindingSource1.DataSource = dsInput.Tables(0)
        DataGridView1.DataSource = BindingSource1
    End Sub

    Private Function GetExcelData(filename As String, fileType As String) As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            Using stream = File.Open(filename, FileMode.Open, FileAccess.Read)
                ' Auto-detect format, supports:
                '  - Binary Excel files (2.0-2003 format)
                '  - OpenXml Excel files (2007 format)
                ' A .csv file takes the csv reader.
                Using reader = If(fileType.ToLower = ".csv", ExcelReaderFactory.CreateCsvReader(stream), ExcelReaderFactory.CreateReader(stream))
                    ' UseHeaderRow takes the first sheet row as column names rather than data.
                    ' UseColumnDataType=False stops the reader giving columns a type inferred from
                    ' their cells.
                    Me.dsInput = reader.AsDataSet(New ExcelDataSetConfiguration() With {
                                   .UseColumnDataType = False,
                                   .ConfigureDataTable = Function(tablereader) New ExcelDataTableConfiguration() With {.UseHeaderRow = True}})
                End Using
            End Using
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        count = 0

        Try
            'Test if the dataset has been populated
            If dsInput Is Nothing OrElse dsInput.Tables.Count = 0 OrElse dsInput.Tables.Item(0) Is Nothing Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If

            If dsInput.Tables.Item(0).Rows.Count = 0 Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If

            With ProgressBar1
                .Visible = True
                .Minimum = 0
                ' The bar steps once for every row, skipped rows included, so it reaches Maximum
                ' at the end of the loop.
                .Maximum = dsInput.Tables.Item(0).Rows.Count
                .Value = 0
                .Step = 1
            End With

            Cursor.Current = Cursors.WaitCursor

            For Each dr As DataRow In dsInput.Tables.Item(0).Rows

                ProgressBar1.PerformStep()

                ' Column 0 must hold the e-mail address, and a row that is blank there is skipped.
                If String.IsNullOrEmpty(dr.Item(0).ToString.Trim) = True Then
                    Continue For
                End If
                ' A row done by an earlier run is not done again.
                If dr("Done") = True Then Continue For

                Dim MatchingContacts() As DataRow = dtContacts.Select(String.Format("Email = '{0}'", dr.Item(0).ToString.Trim.Replace("'", "''")))
                If MatchingContacts.Length <> 0 Then
                    Dim ContactId As String
                    Dim EmailAddress As String = String.Empty
                    Dim sqlEmail As String = String.Empty

                    For x As Integer = 0 To MatchingContacts.Length - 1

                        ' Contacts whose address already starts with '?' or '!' are passed over,
                        ' so they are neither updated nor logged.
                        If MatchingContacts(x).Item("Email").ToString.StartsWith("?") = True Or MatchingContacts(x).Item("Email").ToString.StartsWith("!") = True Then
                            Continue For
                        End If
                        ContactId = MatchingContacts(x).Item(0)
                        If CheckBox1.Checked = True Then
                            EmailAddress = "!" + MatchingContacts(x).Item("Email").ToString.Trim
                            sqlEmail = String.Format(", Email='{0}'", EmailAddress.Replace("'", "''"))
                            ' The loaded contact is marked too, so a later run passes over it.
                            MatchingContacts(x).Item("Email") = EmailAddress
                        End If


                        'Update the Newsletter field
                        SoldeTec.Application.DataService.Datasave.SQLNonQuery(String.Format("Update Contacts Set Newsletter='False'{0} Where ContactId='{1}'", sqlEmail, ContactId.Replace("'", "''")))

                        'Create Log
                        CreateLog(MatchingContacts(x).Item(0), dr)

                        'Update the input data
                        dr("Done") = True
                        ' count rises once per contact, so one address shared by two contacts adds
                        ' 2.
                        count += 1
                    Next

                Else

                    'Continue to next datarow
                    Continue For

                End If

            Next


            ' The status shows contacts updated, not input rows.
            ToolStripStatusLabel1.Text = "Completed: " + count.ToString + " Contacts updated"

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Builds one LogItems row in dsData for the contact, plus one LogData row when the sheet has
    ''' notes. The database is not touched until Button1 saves.
    ''' </summary>
    Private Sub CreateLog(ContactId As String, ByRef dr As DataRow)

        Dim logItem As DataRow = dsData.Tables("LogItems").NewRow
        logItem(0) = SoldeTec.Application.Factory.GetStringKey
        logItem.Item("ItemId") = ContactId
        logItem.Item("LogDate") = DateTime.Now
        logItem.Item("Subject") = StringLimit("E-Mail address " + dr.Item(0) + " has unsubscribed." + Environment.NewLine + "Reason: " + dr.Item(1).ToString, 500)
        logItem.Item("Type") = 0
        logItem.Item("ShortUser") = "Admin"
        logItem.Item("Icon") = 1
        logItem.Item("UserId") = ""
        logItem.Item("Highlight") = 1
        logItem.Item("CompanyId") = ""
        logItem.Item("HasLogData") = False
        logItem.EndEdit()

        ' Blank notes produce no LogData row, and HasLogData stays False. A sheet of two columns has
        ' the Done column in column 2, and no notes.
        If dr.Table.Columns(2).ColumnName = "Done" OrElse String.IsNullOrEmpty(dr.Item(2).ToString.Trim) = True Then
            logItem.Item("HasLogData") = False
            logItem.EndEdit()
        Else
            logItem.Item("HasLogData") = True
            ' Column 2 of the input row, when it is not the Done column, goes into the LogData
            ' row. The new row's key is copied into LogItems.LogDataId, the column that
            ' Form1_Shown checks for.
            Dim logData As DataRow = dsData.Tables("LogData").NewRow
            logData(0) = SoldeTec.Application.Factory.GetStringKey
            logData.Item(1) = dr.Item(2).ToString.Trim
            logData.Item(2) = 0
            logItem.Item("LogDataId") = logData.Item(0).ToString
            logItem.EndEdit()
            dsData.Tables("LogData").Rows.Add(logData)
        End If
        dsData.Tables("LogItems").Rows.Add(logItem)
    End Sub

    ''' <summary>
    ''' Trims first and then cuts to len characters. Blank or whitespace-only text gives an empty
    ''' string, and a 520-character subject with len 500 keeps its first 500 characters.
    ''' </summary>
    Private Function StringLimit(ByVal str As String, ByVal len As Integer) As String
        If String.IsNullOrEmpty(str.Trim) = True Then Return String.Empty
        If str.Trim.Length <= len Then
            Return str.Trim
        Else
            Return str.Trim.Substring(0, len)
        End If
    End Function

    ''' <summary>
    ''' Only the rows returned by GetChanges are sent, which are the log rows added since the
    ''' AcceptChanges at load. The contact updates were already written one by one in Button4.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Try
            Cursor.Current = Cursors.WaitCursor

            ' Nothing is saved when no log rows were added. After a failed save the error is shown
            ' and the form stays open, so the log rows can be saved again.
            If dsData.HasChanges() Then SoldeTec.Application.DataService.Datasave.SaveData(dsData.GetChanges)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Exit Sub
        Finally
            Cursor.Current = Cursors.Default
        End Try

        ' Reached only when the save did not throw or there was nothing to save.
        Me.Close()
    End Sub
End Class
