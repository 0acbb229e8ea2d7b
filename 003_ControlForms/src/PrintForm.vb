' Fills a Word template with one contract's weekly operative time and leaves each filled copy open
' in a visible Word window. Print filters the OperativesTime view by contract and week, fetching
' rows from the data service when none are held locally, then looks up the contract and client
' rows. It then starts Word and calls PrintSheet repeatedly, each call opening a fresh copy of the
' template. PrintSheet replaces or deletes every field from the operative, contract or client data
' and returns the next unprinted row index, or 1001 to make Print stop and fail.
Option Compare Text

Imports System.IO
Imports WDS2

Public Class PrintForm
    ''' <summary>
    ''' Set by Print before any PrintSheet call; PrintSheet reads templateFile, and the filter on
    ''' dvOperatives uses contractId and weekEnding.
    ''' </summary>
    Private contractId As String
    Private weekEnding As Date
    Private templateFile As String

    ''' <summary>
    ''' Created once in Print and shared by every PrintSheet call, so all sheets for one print open
    ''' in the same Word instance.
    ''' </summary>
    Private wrdApp As Word2000.Application
    Private parentObject As ControlMain
    Private Datasource As Object
    Private dsData As DataSet
    ''' <summary>
    ''' Wraps the OperativesTime table; the filter set in Print decides which rows PrintSheet
    ''' addresses by index.
    ''' </summary>
    Private dvOperatives As DataView
    ''' <summary>
    ''' Found by key in Print; PrintSheet reads the company, job, client and purchase reference
    ''' columns from it.
    ''' </summary>
    Private drContract As DataRow
    Private sTemplate As String
    ''' <summary>
    ''' May be Nothing when FindContact finds no client; only the fax, worktel and email fields
    ''' check for this.
    ''' </summary>
    Private drClient As DataRow

    ''' <summary>
    ''' Reassigned for every field, so it always refers to the field currently being replaced.
    ''' </summary>
    Private wrdSelection As Word2000.Selection

    Private wrdDoc As Word2000.Document

    ''' <summary>
    ''' Needs an active document whose data object supplies the dataset and parent; the view is
    ''' built here, but its filter is only set in Print.
    ''' </summary>
    Public Sub New()
        Datasource = SoldeTec.Application.ActiveDocument.DataObject
        dsData = Datasource.GetDataset
        parentObject = Datasource.ParentObject

        dvOperatives = New DataView(dsData.Tables("OperativesTime"))
    End Sub

    ''' <summary>
    ''' Returns True only when every sheet was filled; False when no rows match, the contract is
    ''' missing, a sheet fails or an error is shown.
    ''' </summary>
    Public Function Print(ByVal contract As String, ByVal week As Date, ByVal template As String) As Boolean
        weekEnding = week
        templateFile = template
        contractId = contract

        Try
            ' Build dataview to make sure there is data printable

            dvOperatives.RowFilter = String.Format("ContractId = '{0}' AND WeekEnding = '{1}'", contractId, weekEnding.ToLongDateString)
            ' When no row matches locally, pending changes are saved and the contract's operatives
            ' are merged in from the data service; the view then reflects the merged rows.
            If dvOperatives.Count = 0 Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Datasource.save()
                    dsData.Merge(SoldeTec.Application.DataService.DataServer.GetOperatives(contractId))
                Catch ex As Net.Sockets.SocketException
                    MessageBox.Show("Data Service not available")
                    Return False
                Catch ex As Exception
                    MessageBox.Show("Print Module: " & ex.ToString)
                    Return False
                Finally
                    Cursor.Current = Cursors.Default
                End Try

            End If

            ' Still empty after the fetch, so there is nothing to print and Word is never started.
            If dvOperatives.Count = 0 Then
                Return False
            End If

            ' Rows.Find looks up by primary key, so Contracts2 must have one keyed on the contract
            ' id.
            drContract = dsData.Tables("Contracts2").Rows.Find(contractId)
            If drContract Is Nothing Then
                Return False
            End If

            drClient = Datasource.FindContact(drContract("ClientId").ToString)

            ' Set up the data view for the operative time

            Dim iRow As Integer = 0

            ' Loop for each worksheet that needs to be printed

            wrdApp = CreateObject("Word.Application")

            ' Each PrintSheet call consumes one row per "end" field in the template. With 5 rows
            ' and two "end" fields, calls return 2, 4 and then 5, giving three documents.
            Do Until iRow > (dvOperatives.Count - 1)
                iRow = PrintSheet(iRow)
                ' 1001 is the failure value PrintSheet returns, not a row index.
                If iRow = 1001 Then
                    Return False
                End If
            Loop

            Return True


        Catch ex As Exception
            MessageBox.Show("Print Module: " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' start is the first row for this copy of the template; the result is the row pointer after
    ''' the last "end" field filled, which Print passes to the next call.
    ''' </summary>
    Private Function PrintSheet(ByVal start As Integer) As Integer
        Try
            Dim iRow As Integer = start

            ' Copy the template file and open in Word

            Cursor.Current = Cursors.WaitCursor
            ' A temp copy is used so the stored template is never edited; a Nothing result means
            ' the file could not be found.
            sTemplate = SoldeTec.Application.FileServer.ToTempFile("Templates\ControlForms\" & templateFile)
            If sTemplate Is Nothing Then
                MessageBox.Show("Template file not found")
                Return 1001
            End If

            ' The temp copy is handed to the data object for later deletion.
            Datasource.AddToDeleteList(sTemplate)

            ' The document is made visible and left open; it is never saved or closed here.
            wrdDoc = wrdApp.Documents.Open(sTemplate)
            wrdDoc.Select()
            wrdApp.Visible = True

            ' Fill in the Header Information

            If wrdDoc.Fields.Count = 0 Then
                ' A template without fields can never advance the row pointer, so this stops Print
                ' instead.
                Return 1001
            End If

            Dim fld As Word2000.Field
            Dim fieldName As String

            For Each fld In wrdDoc.Fields

                ' Selecting the field first means the following TypeText or Delete replaces the
                ' field itself.
                fld.Select()

                wrdSelection = wrdApp.Selection

                ' Work out the first part of the string

                If wrdSelection.Type = Word2000.WdSelectionType.wdSelectionNormal Then

                    ' Text shorter than three characters gets an empty name and the field is left
                    ' untouched.
                    If wrdSelection.Text.Length < 3 Then
                        fieldName = ""
                    Else
                        ' Drops the first and last characters, so a selection such as «name»
                        ' yields name.
                        fieldName = wrdSelection.Text.Substring(1, wrdSelection.Text.Length - 2)

                        ' If the end of the table and data then delete the line from the template

                        If iRow > (dvOperatives.Count - 1) Then

                            ' Once the rows are exhausted, each remaining field is removed along
                            ' with the character before it, collapsing unused template lines.
                            wrdSelection.Delete()
                            wrdSelection.TypeBackspace()

                        Else

                            ' Names are matched in lower case; Option Compare Text already makes
                            ' the comparison case-insensitive.
                            Select Case fieldName.ToLower

                                Case "name"
                                    wrdSelection.TypeText(dvOperatives(iRow)("OperativeName").ToString)

                                Case "chg"
                                    ' Testing ToString catches DBNull as well as empty text,
                                    ' because DBNull converts to an empty string.
                                    If dvOperatives(iRow)("BasicCharge").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        ' Money values go through ShowMoney, so decimals are cut
                                        ' to two places rather than rounded.
                                        wrdSelection.TypeText(ShowMoney(dvOperatives(iRow)("BasicCharge")))
                                    End If

                                Case "hours"
                                    If dvOperatives(iRow)("BasicHours").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("BasicHours").ToString)
                                    End If

                                Case "jobtitle"
                                    If dvOperatives(iRow)(fieldName).ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)(fieldName).ToString)
                                    End If

                                Case "mon", "tue", "wed", "thu", "fri", "sat", "sun"
                                    ' A DBNull day flag is written back into the dataset row as
                                    ' False, so printing alters the data.
                                    If dvOperatives(iRow)(fieldName) Is DBNull.Value Then
                                        dvOperatives(iRow)(fieldName) = False
                                    End If
                                    ' Days not flagged get the XXXX marker and flagged days are
                                    ' removed.
                                    If Not dvOperatives(iRow)(fieldName) Then
                                        wrdSelection.TypeText("XXXX")
                                    Else
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    End If

                                Case "company"
                                    If drContract("CompanyName").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(drContract("CompanyName").ToString)
                                    End If

                                Case "job"
                                    If drContract("Description").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(drContract("Description").ToString)
                                    End If

                                Case "client"
                                    If drContract("DisplayName").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(drContract("DisplayName").ToString)
                                    End If

                                Case "po"
                                    If drContract("PurchaseRef").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(drContract("PurchaseRef").ToString)
                                    End If

                                Case "weekend"
                                    ' Uses row 0 whatever iRow is, since the filter gives every
                                    ' row the same week ending.
                                    wrdSelection.TypeText(CDate(dvOperatives(0)("WeekEnding")).ToString("ddd dd MMM yyyy"))

                                Case "fax", "worktel", "email"
                                    ' Without a client row the contact fields are simply removed.
                                    If drClient Is Nothing Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        If drClient(fieldName).ToString = "" Then
                                            wrdSelection.Delete()
                                            wrdSelection.TypeBackspace()
                                        Else
                                            wrdSelection.TypeText(drClient(fieldName))
                                        End If
                                    End If

                                Case "payroll"
                                    If dvOperatives(iRow)("PayrollNo").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("PayrollNo"))
                                    End If

                                Case "ot1"
                                    If dvOperatives(iRow)("OT1Hours").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("OT1Hours"))
                                    End If

                                Case "ot2"
                                    If dvOperatives(iRow)("OT2Hours").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("OT2Hours"))
                                    End If

                                Case "ot3"
                                    If dvOperatives(iRow)("OT3Hours").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("OT3Hours"))
                                    End If

                                Case "bhours"
                                    If dvOperatives(iRow)("BasicHours").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(dvOperatives(iRow)("BasicHours"))
                                    End If

                                Case "pay", "basic"
                                    If dvOperatives(iRow)("BasicPay").ToString = "" Then
                                        wrdSelection.Delete()
                                        wrdSelection.TypeBackspace()
                                    Else
                                        wrdSelection.TypeText(ShowMoney(dvOperatives(iRow)("BasicPay")))
                                    End If

                                ' An "end" field marks the end of one operative's block;
                                ' incrementing here makes later fields read the next row.
                                Case "end"
                                    wrdSelection.Delete()
                                    wrdSelection.TypeBackspace()
                                    iRow += 1

                                Case Else
                                    Try
                                        ' Any other name is taken as a column of the operative
                                        ' row; a missing column throws, the name is reported and
                                        ' the field stays in the document.
                                        If dvOperatives(iRow)(fieldName).ToString = "" Then
                                            wrdSelection.Delete()
                                            wrdSelection.TypeBackspace()
                                        Else
                                            wrdSelection.TypeText(ShowMoney(dvOperatives(iRow)(fieldName)))
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show("Word field not recognised - " & fieldName)
                                    End Try
                            End Select

                        End If

                    End If

                End If

            Next

            ' Return the row pointer
            Return iRow


        Catch ex As Net.Sockets.SocketException

            ' Both handlers fall through to the failure value below after showing the error.
            MessageBox.Show("Data Service not available")

        Catch ex As Exception

            MessageBox.Show("PrintSheet " & ex.ToString)

        Finally

            ' Resets the cursor on every path, including the early returns.
            Cursor.Current = Cursors.Default

        End Try

        ' Reached only after an exception, since every other path has returned already.
        Return 1001
    End Function

    ''' <summary>
    ''' Truncates at two decimal places by cutting the text, e.g. 12.3456 becomes 12.34, while 12
    ''' with no point is returned unchanged.
    ''' </summary>
    Private Function ShowMoney(ByVal item As Object) As String
        Dim actualString As String = item.ToString
        Dim index As Integer = actualString.IndexOf(".")

        If index < 0 Then
            Return actualString
        End If

        ' Keeps the point plus the two characters after it, so index 2 gives a length of 5.
        Return actualString.Substring(0, index + 3)
    End Function

End Class
