''' <summary>
''' Asks for a pay rate and a charge rate, or for basic hours when the title names hours; OK hands
''' them back through PayRate, ChargeRate and BasicHours, with two places after the point.
''' </summary>
Public Class EnterRates
    Inherits System.Windows.Forms.Form

    Private ReadOnly payBox As New NumericUpDown With {.DecimalPlaces = 2, .Maximum = 100000}
    Private ReadOnly chargeBox As New NumericUpDown With {.DecimalPlaces = 2, .Maximum = 100000}
    Private ReadOnly hoursBox As New NumericUpDown With {.DecimalPlaces = 2, .Maximum = 1000}

    Public Sub New(ByVal title As String)
        Text = title
        Dim fields As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        If title.Contains("Hours") Then
            AddField(fields, "Basic Hours", hoursBox)
        Else
            AddField(fields, "Pay Rate", payBox)
            AddField(fields, "Charge Rate", chargeBox)
        End If
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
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
        ClientSize = New Size(280, 120)
    End Sub

    Private Shared Sub AddField(ByVal fields As TableLayoutPanel, ByVal caption As String, ByVal box As NumericUpDown)
        fields.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left})
        fields.Controls.Add(box)
    End Sub

    ''' <summary>A value with two places after the point, as the database holds money (16.5 is 16.50).</summary>
    Private Shared Function TwoPlaces(ByVal value As Decimal) As Decimal
        Return Decimal.Round(value, 2) + 0.00D
    End Function

    Public ReadOnly Property PayRate As Decimal
        Get
            Return TwoPlaces(payBox.Value)
        End Get
    End Property

    Public ReadOnly Property ChargeRate As Decimal
        Get
            Return TwoPlaces(chargeBox.Value)
        End Get
    End Property

    Public ReadOnly Property BasicHours As Decimal
        Get
            Return TwoPlaces(hoursBox.Value)
        End Get
    End Property

End Class
