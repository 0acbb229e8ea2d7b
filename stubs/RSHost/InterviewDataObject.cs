// Stand-in for the host's data object of interviews (Factory.GetDataObject): its dataset holds the
// Interviews table with the database's columns, keyed on InterviewId, and Save writes the changes
// through the data service's Datasave.SaveData.
using System.Data;

namespace RSHost
{
	public class InterviewDataObject
	{
		readonly DataSet data = new DataSet();

		public InterviewDataObject()
		{
			DataTable interviews = SoldeTec.Application.DataService.DataServer.SQLQuery("SELECT * FROM Interviews WHERE 1 = 0");
			interviews.TableName = "Interviews";
			interviews.PrimaryKey = new[] { interviews.Columns["InterviewId"] };
			data.Tables.Add(interviews);
		}

		public DataSet GetDataset()
		{
			return data;
		}

		/// <summary>Writes the added, changed and deleted rows to the database.</summary>
		public void Save()
		{
			SoldeTec.Application.DataService.Datasave.SaveData(data.GetChanges());
			data.AcceptChanges();
		}
	}
}
