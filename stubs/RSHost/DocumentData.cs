// Stand-in for the host's documents: the active Document that the host opens for an add-in whose
// start class edits one (ControlForms' ControlMain), and its data object
// (Application.ActiveDocument.DataObject): one shared DataSet of the document's tables, saved
// through the data service, contact look-ups, log entries and the temporary files to delete. It is
// also the data object of interviews that Factory.GetDataObject gives (006).
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MySqlConnector;

namespace RSHost
{
	public class DocumentData : IDisposable
	{
		DataSet data = new DataSet();
		readonly List<object> editors = new List<object>();
		readonly List<string> deleteList = new List<string>();

		/// <summary>The window that shows the document (ControlForms sets its ControlMain).</summary>
		public object ParentObject { get; set; }

		/// <summary>Loads the schema of each table (no rows), keyed on its first column.</summary>
		public DocumentData(IEnumerable<string> tables)
		{
			foreach (string name in tables)
			{
				DataTable table = SoldeTec.Application.DataService.DataServer.SQLQuery("SELECT * FROM " + name + " WHERE 1 = 0");
				table.TableName = name;
				table.PrimaryKey = new[] { table.Columns[0] };
				data.Tables.Add(table);
			}
		}

		/// <summary>Opens a document named after the add-in with the tables named, and makes it the
		/// active document.</summary>
		public static SoldeTec.Document Open(string name, IEnumerable<string> tables)
		{
			SoldeTec.Document document = SoldeTec.Application.Documents.New(name, name, SoldeTec.Application.Factory is Factory factory ? factory.GetStringKey() : name);
			document.DataObject = new DocumentData(tables);
			SoldeTec.Application.Documents.Add(document);
			SoldeTec.Application.ActiveDocument = document;
			return document;
		}

		/// <summary>Gives the document's window the screen below the host's window, as the host's
		/// document area would; asks its CloseQuery when it is closed (False keeps it open) and closes
		/// the document once the window has gone.</summary>
		public static void ShowAsDocument(Form window, Form host, SoldeTec.Document document)
		{
			Rectangle area = Screen.PrimaryScreen.WorkingArea;
			int top = host == null ? area.Top : host.Bottom;
			window.StartPosition = FormStartPosition.Manual;
			window.Bounds = new Rectangle(area.Left, top, area.Width, area.Bottom - top);
			MethodInfo closeQuery = window.GetType().GetMethod("CloseQuery", Type.EmptyTypes);
			if (closeQuery != null)
				window.FormClosing += (s, e) => e.Cancel = !(bool)closeQuery.Invoke(window, null);
			window.FormClosed += (s, e) =>
			{
				if (SoldeTec.Application.ActiveDocument == document)
					SoldeTec.Application.ActiveDocument = null;
				SoldeTec.Application.Documents.Remove(document);
			};
		}

		public DataSet GetDataSet()
		{
			return data;
		}

		/// <summary>Registers a form whose Endedit EndEdits calls.</summary>
		public void EditStart(object form)
		{
			if (!editors.Contains(form))
				editors.Add(form);
		}

		/// <summary>Ends the edits of the registered forms still open. A form that cannot end its edits
		/// yet (ControlForms' bookings form registers before it has loaded its contract) is passed over,
		/// as the host does, and the others still end theirs.</summary>
		public void EndEdits()
		{
			editors.RemoveAll(f => f is Control control && control.IsDisposed);
			foreach (object form in editors.ToList())
			{
				try
				{
					form.GetType().GetMethod("Endedit", BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase, null, Type.EmptyTypes, null)?.Invoke(form, null);
				}
				catch (TargetInvocationException) { }
			}
		}

		/// <summary>Writes the dataset's changes to the database and accepts them.</summary>
		public void Save()
		{
			DataSet changes = data.GetChanges();
			if (changes == null)
				return;
			SoldeTec.Application.DataService.Datasave.SaveData(changes);
			data.AcceptChanges();
		}

		/// <summary>The Contacts row of that contact (column 0 ContactId, 1 Descriptor), or null.</summary>
		public DataRow FindContact(string id)
		{
			return FindContactRow(id);
		}

		internal static DataRow FindContactRow(string id)
		{
			var table = new DataTable("Contacts");
			using (var connection = new MySqlConnection(SoldeTec.Application.DataService.DataServer.ConnectionString))
			using (var command = new MySqlCommand("SELECT * FROM Contacts WHERE ContactId = @id", connection))
			{
				command.Parameters.AddWithValue("@id", id);
				using (var adapter = new MySqlDataAdapter(command))
					adapter.Fill(table);
			}
			return table.Rows.Count > 0 ? table.Rows[0] : null;
		}

		/// <summary>Writes a log entry of a contact (kind 0) or company (kind 2): a LogItems row, and a
		/// LogData row holding the text when there is one. companyId is kept with a contact's entry.</summary>
		public void CreateLog(int kind, string id, string subject, string text, int icon, DateTime date, string companyId)
		{
			var factory = (Factory)SoldeTec.Application.Factory;
			DataSet log = SoldeTec.Application.DataService.DataServer.GetEmptyDataSet();
			DataRow item = log.Tables["LogItems"].NewRow();
			item[0] = factory.GetStringKey();
			item["ItemId"] = id;
			item["LogDate"] = date;
			item["Subject"] = subject.Length > 500 ? subject.Substring(0, 500) : subject;
			item["Type"] = kind;
			item["ShortUser"] = SoldeTec.Application.ShortUser;
			item["Icon"] = icon;
			item["UserId"] = UserId();
			item["Highlight"] = 0;
			item["CompanyId"] = kind == 2 ? id : companyId;
			item["HasLogData"] = !string.IsNullOrEmpty(text);
			if (!string.IsNullOrEmpty(text))
			{
				DataRow logData = log.Tables["LogData"].NewRow();
				logData[0] = factory.GetStringKey();
				logData[1] = text;
				logData[2] = 0;
				log.Tables["LogData"].Rows.Add(logData);
				item["LogDataId"] = logData[0];
			}
			log.Tables["LogItems"].Rows.Add(item);
			SoldeTec.Application.DataService.Datasave.SaveData(log);
		}

		static string UserId()
		{
			var users = ((DataSet)SoldeTec.Application.CustomTables).Tables["Users"];
			DataRow user = users.Select().FirstOrDefault(r => string.Equals(r["Username"].ToString(), SoldeTec.Application.LoginName, StringComparison.OrdinalIgnoreCase));
			return user == null ? "" : user["UserId"].ToString();
		}

		/// <summary>A temporary file to delete when the document closes.</summary>
		public void AddToDeleteList(string path)
		{
			deleteList.Add(path);
		}

		/// <summary>Deletes the listed temporary files; one still open elsewhere is left.</summary>
		public void DeleteTempFiles()
		{
			foreach (string path in deleteList.ToList())
			{
				try
				{
					File.Delete(path);
					deleteList.Remove(path);
				}
				catch (IOException) { }
				catch (UnauthorizedAccessException) { }
			}
		}

		public void Dispose()
		{
			editors.Clear();
			ParentObject = null;
			data.Dispose();
		}
	}
}
