// Stand-in for the host program's vacancy window (Factory.ShowVacancy): a plain window listing the
// fields of that Vacancies row.
using System.Windows.Forms;
using MySqlConnector;

namespace RSHost
{
	public class VacancyWindow : Form
	{
		public readonly ListView Fields = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };

		/// <summary>Reads the Vacancies row whose JobNumber is jobNumber; company goes in the caption.</summary>
		public VacancyWindow(string jobNumber, string company)
		{
			Text = "Vacancy " + jobNumber + " - " + company;
			Width = 500;
			Height = 500;
			Fields.Columns.Add("Field", 150);
			Fields.Columns.Add("Value", 320);
			Controls.Add(Fields);
			using (var connection = new MySqlConnection(SoldeTec.Application.DataService.DataServer.ConnectionString))
			using (var command = new MySqlCommand("SELECT * FROM Vacancies WHERE JobNumber = @jobNumber", connection))
			{
				command.Parameters.AddWithValue("@jobNumber", jobNumber);
				connection.Open();
				using (var reader = command.ExecuteReader())
					if (reader.Read())
						for (int i = 0; i < reader.FieldCount; i++)
							Fields.Items.Add(new ListViewItem(new[] { reader.GetName(i), reader.GetValue(i).ToString() }));
			}
		}
	}
}
