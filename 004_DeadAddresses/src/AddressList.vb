' Reads a spreadsheet of email addresses and acts on the contacts whose stored Email equals the
' first column of a row. When the form is shown it checks that the LogItems table has a LogDataId
' column and loads the contact list into dtContacts once. Button3 reads the file into dsInput,
' Button4 marks matching contacts with a "!" prefix and queues log rows in dsData, Button1 saves
' the queued rows and closes, and Button2 writes a Journal entry and sets Descriptor to 99 per
' match. A file must be loaded before Button4 or Button2 does anything.
Imports SoldeTec.Application
Imports ExcelDataReader
Imports System.IO

Public Class AddressList

    ''' <summary>
    ''' Spreadsheet as read by GetExcelData; only its first table is used, with a Done column that
    ''' Button3 appends.
    ''' </summary>
    Dim dsInput As DataSet
    Dim dtInput As DataTable
    Dim dtContacts As DataTable
    ''' <summary>
    ''' Holds the LogItems and LogData rows built by CreateLog until DataService saves them.
    ''' </summary>
    Dim dsData As DataSet
    Dim tables As ArrayList = New ArrayList
    Dim params As Hashtable = New Hashtable
    ''' <summary>
    ''' Number of contacts changed by the latest Button4 or Button2 run, shown in the status bar.
    ''' </summary>
    Dim count As Integer = 0

    Private Sub AddressList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dsData = DataService.DataServer.GetEmptyDataSet
        ' Marks the empty dataset unchanged, so HasChanges later reports only the log rows that
        ' CreateLog adds.
        dsData.AcceptChanges()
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

    Private Sub AddressList_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim dt As DataTable = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim sql As String

            'Check whether version 10 update note has been run. If not inform the user and quit.
            sql = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'LogItems' AND COLUMN_NAME='LogDataId'"
            dt = DataService.DataServer.SQLQuery(sql)
            ' No row means LogItems lacks the LogDataId column that CreateLog fills, so the form
            ' closes.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("Your RS database needs an update to run this utility - Contact DrameNo on 01632 960 000")
                Me.Close()
                Exit Sub
            End If

            'Get All Contacts with valid email address
            Cursor.Current = Cursors.WaitCursor
            ' Loaded once when the form is shown. Addresses already starting with "!" are
            ' excluded, and Run marks the contacts it updates here instead of reloading.
            dtContacts = DataService.DataServer.SQLQuery("Select ContactId, Descriptor, DisplayName, LastName, Email, Newsletter From Contacts Where Descriptor <3 AND Email Not Like '!%'")
            Cursor.Current = Cursors.Default

            ToolStripStatusLabel1.Text = "Ready"


        Catch ex As Exception
            MessageBox.Show(ex.ToString())

        Finally
            Cursor.Current = Cursors.Default
            ' Runs on the early-exit path too, so the schema query table is always disposed.
            If Not dt Is Nothing Then
                dt.Dispose()
            End If
        End Try

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Picking a new file drops any log rows not yet saved.
        dsData.Clear()

        With OpenFileDialog1

            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            .Filter = "Excel Files|*.xls;*.xlsx;*.csv"
            .RestoreDirectory = True
            .Title = "Select a spreadsheet file in xls or xlsx format"
            .Multiselect = False

            If .ShowDialog() <> DialogResult.Cancel Then

                ' On a read error GetExcelData has already shown the exception and returns False.
                If Not GetExcelData(OpenFileDialog1.FileName, Path.GetExtension(OpenFileDialog1.FileName)) Then
                    OpenFileDialog1.Dispose()
                    MsgBox("No data")
                    Exit Sub
                End If

                ' Add Done Column to track progress
                Dim dc As DataColumn = New DataColumn()
                dc.ColumnName = "Done"
                dc.AllowDBNull = True
                dc.DataType = GetType(Boolean)
                ' Done is appended last, so in a two-column sheet it sits at index 2, which
                ' CreateLog tests for.
                dsInput.Tables(0).Columns.Add(dc)

                ' Every row starts False and Button4 sets it True only for rows that updated a
                ' contact.
                For Each dr As DataRow In dsInput.Tables(0).Rows
                    dr("Done") = False
                Next

                TextBox1.Text = OpenFileDialog1.FileName
                OpenFileDialog1.Dispose()

                ToolStripStatusLabel1.Text = "Data Input"

                BindingSource1.DataSource = dsInput.Tables(0)
                DataGridView1.DataSource = BindingSource1

            End If


        End With
    End Sub


    ''' <summary>
    ''' Fills dsInput from the file and returns True, or shows the error and returns False; fileType
    ''' is the extension including its dot.
    ''' </summary>
    Private Function GetExcelData(filename As String, fileType As String) As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor

            Using stream = File.Open(filename, FileMode.Open, FileAccess.Read)
                ' A .csv file takes the csv reader; the others are binary or OpenXml workbooks.
                Using reader As IExcelDataReader = If(fileType.ToLower = ".csv", ExcelReaderFactory.CreateCsvReader(stream), ExcelReaderFactory.CreateReader(stream))
                    ' With UseHeaderRow the first sheet row supplies the column names and is not
                    ' itself a data row.
                    Me.dsInput = reader.AsDataSet(New ExcelDataSetConfiguration() With {
                                    .UseColumnDataType = False,
                        .ConfigureDataTable = Function(tablereader) New ExcelDataTableConfiguration() With {
                        .UseHeaderRow = True
                        }
                    })
                End Using
            End Using

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            Return False

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Function

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        count = 0
        Dim batch As Integer = 0
        Try
            If dsInput Is Nothing OrElse dsInput.Tables(0) Is Nothing Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If

            If dsInput.Tables(0).Rows.Count = 0 Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If

            With ProgressBar1
                .Visible = True
                .Minimum = 0
                ' The bar steps once for every row, blank ones included, so it is full when the
                ' loop ends.
                .Maximum = dsInput.Tables(0).Rows.Count
                .Value = 0
                .Step = 1
            End With

            Cursor.Current = Cursors.WaitCursor
            For Each dr As DataRow In dsInput.Tables(0).Rows
                ProgressBar1.PerformStep()
                ' Rows with a blank first column are skipped.
                If (Not String.IsNullOrEmpty(dr(0).ToString.Trim)) Then

                    ' The input address matches a stored address that is the same (in any case).
                    ' Quotes are doubled so the value stays inside the filter literal.
                    Dim matches As DataRow() = dtContacts.Select(String.Format("Email = '{0}'", dr(0).ToString.Trim.Replace("'", "''")))
                    Dim email As String

                    'Address not on database
                    If matches.Length = 0 Then
                        'NOP:

                        'Address found
                    Else

                        For i As Integer = 0 To matches.Length - 1

                            If Not (matches(i)("Email").ToString.StartsWith("?") Or matches(i)("Email").ToString().StartsWith("!")) Then
                                Dim ContactId As String = matches(i)(0)
                                email = "!" + matches(i)("Email").ToString.Trim
                                DataService.Datasave.SQLNonQuery(String.Format("Update Contacts Set Email='{0}', Newsletter='False' Where ContactId='{1}'", email.Replace("'", "''"), ContactId.Replace("'", "''")))
                                ' The loaded contact is marked too, so a later run passes over it.
                                matches(i)("Email") = email

                                ' Column 0 of the match is ContactId; the input row gives the
                                ' address, the reason and optional detail text.
                                CreateLog(matches(i)(0), dr)
                                dr("Done") = True

                                count += 1
                                batch += 1

                                'Write entries to the database in batches of 100. 
                                'This is to produce correct results in the event of any crash
                                If batch = 100 Then
                                    If dsData.HasChanges Then

                                        DataService.Datasave.SaveData(dsData.GetChanges())

                                        ' Clearing the saved rows keeps the next GetChanges to the
                                        ' new batch only; rows queued after the last full batch
                                        ' stay here until Button1 saves them.
                                        dsData.Tables("LogItems").Clear()
                                        dsData.Tables("LogData").Clear()
                                        batch = 0
                                    End If
                                End If
                            End If
                        Next

                    End If


                End If

            Next

            ToolStripStatusLabel1.Text = "Completed: " + count.ToString + " Contacts updated"

        Catch ex As Exception
            MessageBox.Show(ex.ToString())

        Finally
            Cursor.Current = Cursors.Default


        End Try
    End Sub

    ''' <summary>
    ''' Builds one LogItems row for the contact and, when the input row has detail text in column 2,
    ''' a LogData row linked by LogDataId; both are only added to dsData, not saved.
    ''' </summary>
    Private Sub CreateLog(ContactId As String, ByRef dr As DataRow)

        Dim logItem As DataRow = dsData.Tables("LogItems").NewRow()

        logItem(0) = Factory.GetStringKey()
        logItem("ItemId") = ContactId
        logItem("LogDate") = DateTime.Now
        logItem("Subject") = StringLimit("E-Mail address " + dr(0) + " is not available." + Environment.NewLine + "Reason: " + dr(1).ToString(), 500)
        logItem("Type") = 0
        logItem("ShortUser") = "Admin"
        logItem("Icon") = 1
        logItem("UserId") = ""
        logItem("Highlight") = 1
        logItem("CompanyId") = ""
        logItem("HasLogData") = False
        logItem.EndEdit()

        ' Column 2 of the input row is optional detail text (a sheet of two columns has the Done
        ' column there). When present it goes into a LogData row linked through LogDataId.
        If dr.Table.Columns(2).ColumnName = "Done" OrElse String.IsNullOrEmpty(dr(2).ToString().Trim()) Then

            logItem("HasLogData") = False
            logItem.EndEdit()

        Else

            logItem("HasLogData") = True

            Dim logData As DataRow = dsData.Tables("LogData").NewRow()

            logData(0) = Factory.GetStringKey()
            ' LogData column 1 takes the trimmed detail text from input column 2.
            logData(1) = dr(2).ToString.Trim
            logData(2) = 0

            ' The LogItems row points at the LogData row through the LogData key.
            logItem("LogDataId") = logData(0).ToString

            logItem.EndEdit()

            dsData.Tables("LogData").Rows.Add(logData)

        End If


        dsData.Tables("LogItems").Rows.Add(logItem)

    End Sub

    ''' <summary>
    ''' Trims str, returns an empty string when nothing is left, and otherwise keeps at most len
    ''' characters; a 600-character text comes back as its first 500.
    ''' </summary>
    Private Function StringLimit(str As String, len As Integer) As String

        If (String.IsNullOrEmpty(str.Trim)) Then Return String.Empty
        If (str.Trim.Length <= len) Then Return str.Trim
        Return str.Trim.Substring(0, len)

    End Function

    ''' <summary>
    ''' Saves any log rows still queued in dsData and then closes the form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            If dsData.HasChanges Then
                DataService.Datasave.SaveData(dsData.GetChanges())
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            Exit Sub

        Finally
            Cursor.Current = Cursors.Default

        End Try

        ' After a failed save the error is shown and the form stays open, so the log entries can be
        ' saved again.
        Me.Close()
    End Sub

    ''' <summary>
    ''' For every contact matching an input address, inserts a Journal row with Event 17, the
    ''' contact's LastName as Text, its current Descriptor as Value and its DisplayName as Name,
    ''' then sets its Descriptor to 99.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            ' dtContacts is not changed here, so clicking again matches and counts the same
            ' contacts again.
            count = 0
            If dsInput Is Nothing OrElse dsInput.Tables(0) Is Nothing Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If

            If dsInput.Tables(0).Rows.Count = 0 Then
                MessageBox.Show("There is no data available")
                Exit Sub
            End If


            For Each dr As DataRow In dsInput.Tables(0).Rows

                If (Not String.IsNullOrEmpty(dr(0).ToString.Trim)) Then

                    ' This uses the same whole-address match as Run.
                    Dim matches As DataRow() = dtContacts.Select(String.Format("Email = '{0}'", dr(0).ToString.Trim.Replace("'", "''")))
                    Dim ContactId As String

                    If matches.Length <> 0 Then
                        ' EventDate is stored as today's date in yyyy-MM-dd form, without the time
                        ' of day.
                        Dim timestamp = Date.Today.ToString("yyyy-MM-dd")
                        For i As Integer = 0 To matches.Length - 1
                            ContactId = matches(i)("ContactId")
                            Dim sql1 As String = String.Format("Insert Into Journal (EventId, EventDate,Event, Username, Text, Value, EntityId, Name) 
                                                Values('{0}', '{1}',17,'Admin','{2}', {3},'{4}', '{5}')", Factory.GetStringKey(), timestamp, matches(i)("LastName").ToString().Replace("'", "''"), CInt(matches(i)("Descriptor")), ContactId, matches(i)("DisplayName").ToString().Replace("'", "''"))
                            DataService.Datasave.SQLNonQuery(sql1)
                            Dim sql2 As String = String.Format("Update Contacts Set Descriptor=99 Where ContactId='{0}'", ContactId)
                            DataService.Datasave.SQLNonQuery(sql2)
                            count += 1
                        Next
                    End If

                End If
            Next
            ' count here holds the number of contacts set to Descriptor 99.
            ToolStripStatusLabel1.Text = "Completed: " + count.ToString + " Contacts deleted"
        Catch ex As Exception
            MessageBox.Show(ex.ToString())

        End Try
    End Sub

End Class
