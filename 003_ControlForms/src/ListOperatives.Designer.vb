<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListOperatives
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Private WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendSMSTextToSelectedOpearativeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowSelectedOperativesFormToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearTicksOnSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddUnNamedOperativeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SetRatesOnSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BasicRateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverTimeRate1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverTimeRate2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverTimeRate3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BasicHoursToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetTicksOnSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SendSMSTextToSelectedOpearativeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowSelectedOperativesFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearTicksOnSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetTicksOnSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.AddUnNamedOperativeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetRatesOnSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BasicRateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OverTimeRate1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OverTimeRate2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OverTimeRate3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BasicHoursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripLabel1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(761, 34)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = My.Resources.Resources.PrintHS
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(76, 29)
        Me.ToolStripButton1.Text = "Print"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = My.Resources.Resources.excel_new
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(163, 29)
        Me.ToolStripButton2.Text = "Excel Timesheet"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(0, 29)
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 34)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 62
        Me.DataGridView1.Size = New System.Drawing.Size(761, 232)
        Me.DataGridView1.TabIndex = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectAllToolStripMenuItem, Me.SendSMSTextToSelectedOpearativeToolStripMenuItem, Me.ShowSelectedOperativesFormToolStripMenuItem, Me.ClearTicksOnSelectedToolStripMenuItem, Me.SetTicksOnSelectedToolStripMenuItem, Me.ToolStripSeparator2, Me.ToolStripMenuItem1, Me.ToolStripSeparator3, Me.AddUnNamedOperativeToolStripMenuItem, Me.SetRatesOnSelectedToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(384, 272)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Image = My.Resources.Resources.HtmlBalanceBracesHS
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'SendSMSTextToSelectedOpearativeToolStripMenuItem
        '
        Me.SendSMSTextToSelectedOpearativeToolStripMenuItem.Image = My.Resources.Resources.SMS16
        Me.SendSMSTextToSelectedOpearativeToolStripMenuItem.Name = "SendSMSTextToSelectedOpearativeToolStripMenuItem"
        Me.SendSMSTextToSelectedOpearativeToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.SendSMSTextToSelectedOpearativeToolStripMenuItem.Text = "Send SMS Text to Selected Operative"
        '
        'ShowSelectedOperativesFormToolStripMenuItem
        '
        Me.ShowSelectedOperativesFormToolStripMenuItem.Image = My.Resources.Resources.PropertiesHS
        Me.ShowSelectedOperativesFormToolStripMenuItem.Name = "ShowSelectedOperativesFormToolStripMenuItem"
        Me.ShowSelectedOperativesFormToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.ShowSelectedOperativesFormToolStripMenuItem.Text = "Show Selected Operative's Form"
        '
        'ClearTicksOnSelectedToolStripMenuItem
        '
        Me.ClearTicksOnSelectedToolStripMenuItem.Image = My.Resources.Resources.DeleteHS
        Me.ClearTicksOnSelectedToolStripMenuItem.Name = "ClearTicksOnSelectedToolStripMenuItem"
        Me.ClearTicksOnSelectedToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.ClearTicksOnSelectedToolStripMenuItem.Text = "Clear Ticks on Selected"
        '
        'SetTicksOnSelectedToolStripMenuItem
        '
        Me.SetTicksOnSelectedToolStripMenuItem.Image = My.Resources.Resources.TaskHS
        Me.SetTicksOnSelectedToolStripMenuItem.Name = "SetTicksOnSelectedToolStripMenuItem"
        Me.SetTicksOnSelectedToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.SetTicksOnSelectedToolStripMenuItem.Text = "Set Ticks on Selected"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(380, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.CopyHS
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(383, 32)
        Me.ToolStripMenuItem1.Text = "Copy From Last Week"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(380, 6)
        '
        'AddUnNamedOperativeToolStripMenuItem
        '
        Me.AddUnNamedOperativeToolStripMenuItem.Image = My.Resources.Resources.candidate
        Me.AddUnNamedOperativeToolStripMenuItem.Name = "AddUnNamedOperativeToolStripMenuItem"
        Me.AddUnNamedOperativeToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.AddUnNamedOperativeToolStripMenuItem.Text = "Add Booking - No Operative"
        '
        'SetRatesOnSelectedToolStripMenuItem
        '
        Me.SetRatesOnSelectedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BasicRateToolStripMenuItem, Me.OverTimeRate1ToolStripMenuItem, Me.OverTimeRate2ToolStripMenuItem, Me.OverTimeRate3ToolStripMenuItem, Me.BasicHoursToolStripMenuItem})
        Me.SetRatesOnSelectedToolStripMenuItem.Name = "SetRatesOnSelectedToolStripMenuItem"
        Me.SetRatesOnSelectedToolStripMenuItem.Size = New System.Drawing.Size(383, 32)
        Me.SetRatesOnSelectedToolStripMenuItem.Text = "Set Rates on Selected"
        '
        'BasicRateToolStripMenuItem
        '
        Me.BasicRateToolStripMenuItem.Name = "BasicRateToolStripMenuItem"
        Me.BasicRateToolStripMenuItem.Size = New System.Drawing.Size(245, 34)
        Me.BasicRateToolStripMenuItem.Text = "Basic Rate"
        '
        'OverTimeRate1ToolStripMenuItem
        '
        Me.OverTimeRate1ToolStripMenuItem.Name = "OverTimeRate1ToolStripMenuItem"
        Me.OverTimeRate1ToolStripMenuItem.Size = New System.Drawing.Size(245, 34)
        Me.OverTimeRate1ToolStripMenuItem.Text = "OverTime Rate 1"
        '
        'OverTimeRate2ToolStripMenuItem
        '
        Me.OverTimeRate2ToolStripMenuItem.Name = "OverTimeRate2ToolStripMenuItem"
        Me.OverTimeRate2ToolStripMenuItem.Size = New System.Drawing.Size(245, 34)
        Me.OverTimeRate2ToolStripMenuItem.Text = "OverTime Rate 2"
        '
        'OverTimeRate3ToolStripMenuItem
        '
        Me.OverTimeRate3ToolStripMenuItem.Name = "OverTimeRate3ToolStripMenuItem"
        Me.OverTimeRate3ToolStripMenuItem.Size = New System.Drawing.Size(245, 34)
        Me.OverTimeRate3ToolStripMenuItem.Text = "OverTime Rate 3"
        '
        'BasicHoursToolStripMenuItem
        '
        Me.BasicHoursToolStripMenuItem.Name = "BasicHoursToolStripMenuItem"
        Me.BasicHoursToolStripMenuItem.Size = New System.Drawing.Size(245, 34)
        Me.BasicHoursToolStripMenuItem.Text = "Basic Hours"
        '
        'ListOperatives
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 19)
        Me.ClientSize = New System.Drawing.Size(761, 266)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ListOperatives"
        Me.Text = "ListOperatives"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
