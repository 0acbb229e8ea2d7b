// Stand-in for the host's "My Candidates" view (Factory.ShowMyCandidates): a plain dialog listing
// the candidates (Contacts with Descriptor 2) whose consultant is the login user.
using System.Data;
using System.Windows.Forms;
using MySqlConnector;

namespace RSHost
{
	public class MyCandidatesList : Form
	{
		public MyCandidatesList()
		{
			Text = "My Candidates - " + SoldeTec.Application.LoginName;
			StartPosition = FormStartPosition.CenterParent;
			Width = 700;
			Height = 400;
			var candidates = new DataTable("Contacts");
			using (var connection = new MySqlConnection(SoldeTec.Application.DataService.DataServer.ConnectionString))
			using (var command = new MySqlCommand("SELECT DisplayName, JobTitle, City, MobileTel, Email, ContactStatus FROM Contacts WHERE Descriptor = 2 AND Username = @user ORDER BY DisplayName", connection))
			{
				command.Parameters.AddWithValue("@user", SoldeTec.Application.LoginName);
				using (var adapter = new MySqlDataAdapter(command))
					adapter.Fill(candidates);
			}
			Controls.Add(new DataGridView { Name = "Candidates", DataSource = candidates, Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill });
			var close = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
			Controls.Add(close);
			CancelButton = close;
		}
	}
}
