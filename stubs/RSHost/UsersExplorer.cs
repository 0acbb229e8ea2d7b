// Stand-in for the host program's users explorer (Factory.GetUsersExplorer): a plain dialog listing
// the users of Application.CustomTables; OK (or a double-click) chooses the selected user.
using System.Data;
using System.Windows.Forms;

namespace RSHost
{
	public class UsersExplorer : Form
	{
		readonly ListBox users = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };

		public UsersExplorer()
		{
			Text = "Users";
			ClientSize = new System.Drawing.Size(260, 300);
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			foreach (DataRow row in ((DataSet)SoldeTec.Application.CustomTables).Tables["Users"].Rows)
				users.Items.Add(row["Username"].ToString());
			users.DoubleClick += (s, e) => { if (users.SelectedItem != null) DialogResult = DialogResult.OK; };
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
			var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
			buttons.Controls.Add(cancel);
			buttons.Controls.Add(ok);
			Controls.Add(users);
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>The user chosen with OK, or "" when none was.</summary>
		public string SelectedUser
		{
			get { return DialogResult == DialogResult.OK && users.SelectedItem != null ? (string)users.SelectedItem : ""; }
		}
	}
}
