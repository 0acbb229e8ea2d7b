// Stand-in for the host's interview dialog (Factory.GetNewInterview): a plain dialog that edits
// one row of a data object's Interviews table. Closing with OK writes the fields into the row;
// the caller then saves the data object.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace RSHost
{
	public class InterviewDialog : Form
	{
		static readonly string[] TextColumns = { "Company", "Job", "ClientName", "CandidateName" };
		readonly DataRow row;
		readonly DateTimePicker interviewDate = new DateTimePicker { Name = "InterviewDate", Format = DateTimePickerFormat.Custom, CustomFormat = "dd MMM yyyy HH:mm", ShowCheckBox = true, Width = 220 };
		readonly CheckBox isFinal = new CheckBox { Name = "IsFinalInterview", Text = "Final interview", AutoSize = true };

		public InterviewDialog(DocumentData dataObject, string id)
		{
			row = dataObject.GetDataSet().Tables["Interviews"].Rows.Find(id);
			Text = "Interview";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = false;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			var layout = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
			foreach (string column in TextColumns)
			{
				layout.Controls.Add(new Label { Text = column, AutoSize = true, Anchor = AnchorStyles.Left });
				layout.Controls.Add(new TextBox { Name = column, Text = row[column].ToString(), Width = 220 });
			}
			layout.Controls.Add(new Label { Text = "InterviewDate", AutoSize = true, Anchor = AnchorStyles.Left });
			interviewDate.Checked = !row.IsNull("InterviewDate");
			if (interviewDate.Checked)
				interviewDate.Value = (DateTime)row["InterviewDate"];
			layout.Controls.Add(interviewDate);
			layout.Controls.Add(new Label());
			isFinal.Checked = !row.IsNull("IsFinalInterview") && Convert.ToBoolean(row["IsFinalInterview"]);
			layout.Controls.Add(isFinal);
			var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			layout.Controls.Add(ok);
			layout.Controls.Add(cancel);
			Controls.Add(layout);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			base.OnFormClosing(e);
			if (e.Cancel || DialogResult != DialogResult.OK)
				return;
			foreach (string column in TextColumns)
				row[column] = Controls.Find(column, true)[0].Text;
			row["InterviewDate"] = interviewDate.Checked ? (object)interviewDate.Value : DBNull.Value;
			row["IsFinalInterview"] = isFinal.Checked;
		}
	}
}
