''' <summary>
''' The plain dialog that NewContract and Operative are: one editor for each named column of one row
''' of the shared dataset, by the column's type (text, number, tick, or a date whose tick clears it).
''' OK writes the changed values into the row in place; Cancel leaves the row as it was.
''' </summary>
Public Class RowEditor
    Inherits System.Windows.Forms.Form

    Protected Row As DataRow
    Private ReadOnly editors As New Dictionary(Of String, Control)
    Private ReadOnly startValues As New Dictionary(Of String, Object)

    Protected Sub New(ByVal tableName As String, ByVal key As String, ByVal columns() As String)
        Dim dsData As DataSet = SoldeTec.Application.ActiveDocument.DataObject.GetDataSet
        Row = dsData.Tables(tableName).Rows.Find(key)

        Dim fields As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .Padding = New Padding(6)}
        For Each name As String In columns
            If Not Row.Table.Columns.Contains(name) Then Continue For
            Dim editor As Control = NewEditor(Row.Table.Columns(name).DataType, Row(name), name.EndsWith("Notes"))
            Dim field As New Panel With {.Size = New Size(300, editor.Height + 6)}
            field.Controls.Add(New Label With {.Text = name, .Location = New Point(0, 4), .Size = New Size(110, 18)})
            editor.Location = New Point(112, 0)
            editor.Width = 180
            field.Controls.Add(editor)
            fields.Controls.Add(field)
            editors.Add(name, editor)
            startValues.Add(name, EditorValue(editor))
        Next

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim ok As New Button With {.Text = "OK"}
        AddHandler ok.Click, AddressOf OnOk
        buttons.Controls.Add(cancel)
        buttons.Controls.Add(ok)
        Controls.Add(fields)
        Controls.Add(buttons)
        AcceptButton = ok
        CancelButton = cancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(3 * 306 + 20, Math.Min(560, CInt(Math.Ceiling(editors.Count / 3)) * 34 + 60))
    End Sub

    Private Shared Function NewEditor(ByVal type As Type, ByVal value As Object, ByVal multiline As Boolean) As Control
        Select Case type.Name
            Case "Boolean"
                Return New CheckBox With {.Checked = Not IsDBNull(value) AndAlso CBool(value), .Height = 22}
            Case "DateTime"
                Dim picker As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .ShowCheckBox = True}
                If IsDBNull(value) Then
                    picker.Checked = False
                Else
                    picker.Value = CDate(value)
                    picker.Checked = True
                End If
                Return picker
            Case "Decimal", "Double", "Single", "Int32", "Int16", "Int64"
                Dim number As New NumericUpDown With {.Minimum = -1000000, .Maximum = 1000000, .DecimalPlaces = If(type.Name.StartsWith("Int"), 0, 2)}
                If Not IsDBNull(value) Then number.Value = CDec(value)
                Return number
            Case Else
                Return New TextBox With {.Text = value.ToString, .Multiline = multiline, .AcceptsReturn = multiline, .Height = If(multiline, 54, 22), .ScrollBars = If(multiline, ScrollBars.Vertical, ScrollBars.None)}
        End Select
    End Function

    ''' <summary>The editor's value as the column takes it; an unticked date is DBNull.</summary>
    Private Shared Function EditorValue(ByVal editor As Control) As Object
        If TypeOf editor Is CheckBox Then Return DirectCast(editor, CheckBox).Checked
        If TypeOf editor Is DateTimePicker Then
            Dim picker As DateTimePicker = DirectCast(editor, DateTimePicker)
            If picker.Checked Then Return picker.Value.Date Else Return DBNull.Value
        End If
        If TypeOf editor Is NumericUpDown Then Return DirectCast(editor, NumericUpDown).Value
        Return editor.Text
    End Function

    Private Sub OnOk(ByVal sender As Object, ByVal e As EventArgs)
        For Each name As String In editors.Keys
            Dim value As Object = EditorValue(editors(name))
            If Not Object.Equals(value, startValues(name)) Then Row(name) = value
        Next
        Row.EndEdit()
        DialogResult = DialogResult.OK
    End Sub

End Class
