// Stand-ins for windows of the host: the quick text dialog and the contact window that add-ins open
// through Factory (the quick text stand-in sends nothing, it hands the text back; the contact window
// lists the contact's details plainly), and the contacts list that contacts are dragged from onto
// the add-ins (as comma-separated "0,<ContactId>", 0 marking a contact).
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
			Controls.Add(new Label { Text = "Text to " + mobile, Dock = DockStyle.Top, Height = 22 });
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

	/// <summary>The host's contacts list: every contact, dragged out as "0,ContactId".</summary>
	public class ContactsExplorer : Form
	{
		public readonly ListView Contacts = new ListView { View = View.Details, Dock = DockStyle.Fill, FullRowSelect = true, MultiSelect = false };

		public ContactsExplorer()
		{
			Text = "Contacts";
			ClientSize = new Size(420, 300);
			Contacts.Columns.Add("Name", 180);
			Contacts.Columns.Add("Company", 160);
			Contacts.Columns.Add("Kind", 60);
			DataTable contacts = SoldeTec.Application.DataService.DataServer.SQLQuery("SELECT ContactId, DisplayName, Company, Descriptor FROM Contacts ORDER BY DisplayName");
			foreach (DataRow contact in contacts.Rows)
			{
				string kind = contact["Descriptor"].ToString() == "1" ? "Client" : contact["Descriptor"].ToString() == "2" ? "Candidate" : contact["Descriptor"].ToString();
				Contacts.Items.Add(new ListViewItem(new[] { contact["DisplayName"].ToString(), contact["Company"].ToString(), kind }) { Tag = contact["ContactId"].ToString() });
			}
			Contacts.ItemDrag += (s, e) => DoDragDrop(new DataObject(DataFormats.CommaSeparatedValue, "0," + ((ListViewItem)e.Item).Tag), DragDropEffects.Copy);
			Controls.Add(Contacts);
		}
	}
}
