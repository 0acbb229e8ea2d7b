// Stand-ins for two of the host's windows that add-ins open through Factory: the quick text dialog
// (a text message to a mobile number; the stand-in sends nothing, it hands the text back) and the
// contact window (here the contact's details, plainly listed).
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace RSHost
{
	/// <summary>Factory.GetQuickText: a text for a mobile number; OK hands it back through GetText.</summary>
	public class QuickText : Form
	{
		public readonly TextBox Message = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };

		public QuickText(string mobile)
		{
			Text = "Quick Text to " + mobile;
			ClientSize = new Size(360, 180);
			StartPosition = FormStartPosition.CenterParent;
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			var send = new Button { Text = "Send", DialogResult = DialogResult.OK };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(send);
			Controls.Add(Message);
			Controls.Add(buttons);
			CancelButton = cancel;
		}

		public string GetText()
		{
			return Message.Text;
		}
	}

	/// <summary>Factory.ShowContact: the contact's details, one line a field.</summary>
	public class ContactWindow : Form
	{
		public readonly ListView Details = new ListView { View = View.Details, Dock = DockStyle.Fill, FullRowSelect = true };

		public ContactWindow(string id, string name)
		{
			Text = "Contact: " + name;
			ClientSize = new Size(420, 360);
			Details.Columns.Add("Field", 130);
			Details.Columns.Add("Value", 270);
			DataRow contact = string.IsNullOrEmpty(id) ? null : DocumentData.FindContactRow(id);
			if (contact == null)
				Details.Items.Add(new ListViewItem(new[] { "ContactId", "No contact with id \"" + id + "\"" }));
			else
				foreach (DataColumn column in contact.Table.Columns)
					Details.Items.Add(new ListViewItem(new[] { column.ColumnName, contact[column].ToString() }));
			Controls.Add(Details);
		}
	}
}
