// Replacement of the host's data web service (RSDBService1): the members the add-ins call, running
// their SQL on MariaDB through MySqlConnector. Where SQL Server and MariaDB read the same SQL
// differently it does what SQL Server would: 'True'/'False' literals are 1/0 and a literal such as
// '1 jan 2000' or '15 Dec 2026 10:30' is that date, and INFORMATION_SCHEMA views list the current
// database only.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using MySqlConnector;

namespace RSDBService1
{
	/// <summary>What every part of the service shares: the connection string and the SQL dialect.</summary>
	public abstract class ServiceBase
	{
		public string ConnectionString { get; set; }

		protected ServiceBase(string connectionString)
		{
			ConnectionString = connectionString;
		}

		protected MySqlConnection Open()
		{
			var connection = new MySqlConnection(ConnectionString);
			connection.Open();
			return connection;
		}

		static readonly Regex DateLiteral = new Regex(@"^\s*\d{1,2}\s+[A-Za-z]{3,9}\s+\d{4}(\s+\d{1,2}:\d{2}(:\d{2})?)?\s*$");

		static readonly Regex InformationSchema = new Regex(@"\bINFORMATION_SCHEMA\.(\w+)", RegexOptions.IgnoreCase);

		/// <summary>SQL as SQL Server reads it: 'True'/'False' literals become 1/0,
		/// day-month-name-year literals become ISO dates and an INFORMATION_SCHEMA view holds the rows
		/// of the current database (TABLE_SCHEMA = DATABASE()). Other text is left as written.</summary>
		public static string ToMariaDb(string sql)
		{
			var result = new StringBuilder();
			int i = 0;
			while (i < sql.Length)
			{
				int start = sql.IndexOf('\'', i);
				if (start < 0) { result.Append(InCurrentDatabase(sql.Substring(i))); break; }
				result.Append(InCurrentDatabase(sql.Substring(i, start - i)));
				int end = start + 1;
				while (end < sql.Length && (sql[end] != '\'' || (end + 1 < sql.Length && sql[end + 1] == '\'')))
					end += sql[end] == '\'' ? 2 : 1;
				string literal = sql.Substring(start + 1, Math.Min(end, sql.Length) - start - 1);
				bool national = start > 0 && (sql[start - 1] == 'N' || sql[start - 1] == 'n');
				DateTime date;
				if (!national && string.Equals(literal, "true", StringComparison.OrdinalIgnoreCase))
					result.Append('1');
				else if (!national && string.Equals(literal, "false", StringComparison.OrdinalIgnoreCase))
					result.Append('0');
				else if (DateLiteral.IsMatch(literal) && DateTime.TryParse(literal, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
					result.Append('\'').Append(date.ToString(date.TimeOfDay.Ticks == 0 ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss")).Append('\'');
				else
					result.Append('\'').Append(literal).Append(end < sql.Length ? "'" : "");
				i = end + 1;
			}
			return result.ToString();
		}

		static string InCurrentDatabase(string text)
		{
			return InformationSchema.Replace(text, "(SELECT * FROM INFORMATION_SCHEMA.$1 WHERE TABLE_SCHEMA = DATABASE()) AS `$1`");
		}

		protected MySqlCommand Command(MySqlConnection connection, string sql)
		{
			return new MySqlCommand(ToMariaDb(sql), connection);
		}

		/// <summary>Runs a query into a table of that name; no key information, every column writable.</summary>
		protected DataTable Fill(string sql, string tableName)
		{
			var table = new DataTable(tableName);
			using (var connection = Open())
			using (var adapter = new MySqlDataAdapter(Command(connection, sql)))
				adapter.Fill(table);
			foreach (DataColumn column in table.Columns)
			{
				column.ReadOnly = false;
				column.AllowDBNull = true;
				column.Unique = false;
				column.AutoIncrement = false;
				column.MaxLength = -1;
			}
			return table;
		}

		protected static string Quote(string identifier)
		{
			return "`" + identifier.Replace("`", "``") + "`";
		}

		/// <summary>The columns of a database table, and which of them form its primary key.</summary>
		protected static List<KeyValuePair<string, bool>> Columns(MySqlConnection connection, string table, MySqlTransaction transaction = null)
		{
			var columns = new List<KeyValuePair<string, bool>>();
			using (var command = new MySqlCommand("SELECT COLUMN_NAME, COLUMN_KEY FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @table ORDER BY ORDINAL_POSITION", connection, transaction))
			{
				command.Parameters.AddWithValue("@table", table);
				using (var reader = command.ExecuteReader())
					while (reader.Read())
						columns.Add(new KeyValuePair<string, bool>(reader.GetString(0), reader.GetString(1) == "PRI"));
			}
			if (columns.Count > 0 && !columns.Any(c => c.Value))
				columns[0] = new KeyValuePair<string, bool>(columns[0].Key, true);
			return columns;
		}

		protected static string KeyColumn(MySqlConnection connection, string table)
		{
			return Columns(connection, table).First(c => c.Value).Key;
		}
	}

	/// <summary>Queries (the host's RSFunctions1).</summary>
	public class RSFunctions1 : ServiceBase
	{
		public RSFunctions1(string connectionString) : base(connectionString) { }

		static readonly Regex FromTable = new Regex(@"\bFROM\s+(?:\w+\.)*\[?(\w+)\]?", RegexOptions.IgnoreCase);

		/// <summary>The rows of a query, in a table named after the first table of its FROM clause.</summary>
		public DataTable SQLQuery(string sql)
		{
			Match match = FromTable.Match(sql);
			return Fill(sql, match.Success ? match.Groups[1].Value : "Table");
		}

		public DataTable SelectFromTable(string table, string filter)
		{
			return Fill("SELECT * FROM " + Quote(table) + " WHERE " + filter, table);
		}

		public DataTable GetOperatives(string contractId)
		{
			var table = new DataTable("OperativesTime");
			using (var connection = Open())
			using (var command = new MySqlCommand("SELECT * FROM OperativesTime WHERE ContractId = @id", connection))
			{
				command.Parameters.AddWithValue("@id", contractId);
				using (var adapter = new MySqlDataAdapter(command))
					adapter.Fill(table);
			}
			return table;
		}

		/// <summary>One column of the row whose key is id, or DBNull when there is none.</summary>
		public object GetItem(string table, string id, string column)
		{
			using (var connection = Open())
			using (var command = new MySqlCommand("SELECT " + Quote(column) + " FROM " + Quote(table) + " WHERE " + Quote(KeyColumn(connection, table)) + " = @id", connection))
			{
				command.Parameters.AddWithValue("@id", id);
				return command.ExecuteScalar() ?? DBNull.Value;
			}
		}

		/// <summary>Empty LogItems and LogData tables with the database's columns.</summary>
		public DataSet GetEmptyDataSet()
		{
			var data = new DataSet();
			data.Tables.Add(Fill("SELECT * FROM LogItems WHERE 1 = 0", "LogItems"));
			data.Tables.Add(Fill("SELECT * FROM LogData WHERE 1 = 0", "LogData"));
			return data;
		}
	}

	/// <summary>Writes (the host's RSDatasave1).</summary>
	public class RSDatasave1 : ServiceBase
	{
		/// <summary>Raised by MenusUpdated: the host re-reads its menus.</summary>
		public event EventHandler OnMenusUpdated;

		public RSDatasave1(string connectionString) : base(connectionString) { }

		public int SQLNonQuery(string sql)
		{
			using (var connection = Open())
			using (var command = Command(connection, sql))
				return command.ExecuteNonQuery();
		}

		/// <summary>Writes each table's added, modified and deleted rows to the table of that name.
		/// An added row whose key is already there overwrites it.</summary>
		public void SaveData(DataSet changes)
		{
			if (changes == null)
				return;
			using (var connection = Open())
			using (var transaction = connection.BeginTransaction())
			{
				foreach (DataTable table in changes.Tables)
				{
					var columns = Columns(connection, table.TableName, transaction).Where(c => table.Columns.Contains(c.Key)).ToList();
					var keys = columns.Where(c => c.Value).Select(c => c.Key).ToList();
					if (columns.Count == 0 || keys.Count == 0)
						continue;
					foreach (DataRow row in table.Rows)
					{
						var command = new MySqlCommand { Connection = connection, Transaction = transaction };
						string where = string.Join(" AND ", keys.Select((k, n) => Quote(k) + " = @k" + n));
						for (int n = 0; n < keys.Count; n++)
							command.Parameters.AddWithValue("@k" + n, row.RowState == DataRowState.Deleted || row.RowState == DataRowState.Modified ? row[keys[n], DataRowVersion.Original] : row[keys[n]]);
						if (row.RowState == DataRowState.Deleted)
							command.CommandText = "DELETE FROM " + Quote(table.TableName) + " WHERE " + where;
						else if (row.RowState == DataRowState.Added || row.RowState == DataRowState.Modified)
						{
							for (int n = 0; n < columns.Count; n++)
								command.Parameters.AddWithValue("@c" + n, row[columns[n].Key]);
							command.CommandText = row.RowState == DataRowState.Added
								? "INSERT INTO " + Quote(table.TableName) + " (" + string.Join(", ", columns.Select(c => Quote(c.Key))) + ") VALUES (" + string.Join(", ", columns.Select((c, n) => "@c" + n)) + ") ON DUPLICATE KEY UPDATE " + string.Join(", ", columns.Select(c => Quote(c.Key) + " = VALUES(" + Quote(c.Key) + ")"))
								: "UPDATE " + Quote(table.TableName) + " SET " + string.Join(", ", columns.Select((c, n) => Quote(c.Key) + " = @c" + n)) + " WHERE " + where;
						}
						else
							continue;
						command.ExecuteNonQuery();
					}
				}
				transaction.Commit();
			}
		}

		public void MenusUpdated()
		{
			if (OnMenusUpdated != null)
				OnMenusUpdated(this, EventArgs.Empty);
		}
	}

	/// <summary>Single values (the host's RSProperties1).</summary>
	public class RSProperties1 : ServiceBase
	{
		public RSProperties1(string connectionString) : base(connectionString) { }

		public int GetCount(string sql)
		{
			using (var connection = Open())
			using (var command = Command(connection, sql))
				return Convert.ToInt32(command.ExecuteScalar());
		}
	}

	/// <summary>The file store (the host's RSFiles1).</summary>
	public class RSFiles1
	{
		public string FileStore { get; set; }

		public RSFiles1(string fileStore)
		{
			FileStore = fileStore;
		}

		/// <summary>The file names in the file store's Templates\folder, or null when there is none.</summary>
		public ArrayList GetTemplatesList(string folder)
		{
			string path = Path.Combine(FileStore, "Templates", folder);
			if (!Directory.Exists(path))
				return null;
			var names = new ArrayList(Directory.GetFiles(path).Select(Path.GetFileName).OrderBy(n => n, StringComparer.OrdinalIgnoreCase).ToArray());
			return names;
		}
	}

	/// <summary>Declared by the host's API; no add-in calls it.</summary>
	public class Invoicing { }

	/// <summary>Declared by the host's API; no add-in calls it.</summary>
	public class WDS1 { }
}
