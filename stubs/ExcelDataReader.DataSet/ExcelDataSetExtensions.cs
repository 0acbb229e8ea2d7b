// Stands in for the ExcelDataReader.DataSet package, which is not served here: AsDataSet over the
// real ExcelDataReader's IExcelDataReader, with ExcelDataSetConfiguration and
// ExcelDataTableConfiguration, as 004_DeadAddresses (AddressList.vb) and 007_UnSubscribes
// (Form1.vb) call them. Only the members those callers use.
using System;
using System.Collections.Generic;
using System.Data;

namespace ExcelDataReader
{
	/// <summary>How AsDataSet builds the whole data set.</summary>
	public class ExcelDataSetConfiguration
	{
		/// <summary>True: each column gets the type its values share (object when they differ).
		/// False: every column is of type object.</summary>
		public bool UseColumnDataType { get; set; } = true;

		/// <summary>Called once per sheet, with the reader on that sheet; null means the defaults.</summary>
		public Func<IExcelDataReader, ExcelDataTableConfiguration> ConfigureDataTable { get; set; }
	}

	/// <summary>How AsDataSet builds one sheet's table.</summary>
	public class ExcelDataTableConfiguration
	{
		/// <summary>True: the sheet's first row gives the column names and is not a data row.</summary>
		public bool UseHeaderRow { get; set; }
	}

	public static class ExcelDataReaderExtensions
	{
		/// <summary>Reads every sheet of the workbook, from the first, into a table named after the
		/// sheet; cell values are kept as the reader gives them (empty cells are DBNull).</summary>
		public static DataSet AsDataSet(this IExcelDataReader reader, ExcelDataSetConfiguration configuration = null)
		{
			if (reader == null)
				throw new ArgumentNullException(nameof(reader));
			if (configuration == null)
				configuration = new ExcelDataSetConfiguration();

			reader.Reset();
			var result = new DataSet();
			do
			{
				ExcelDataTableConfiguration tableConfiguration = configuration.ConfigureDataTable != null
					? configuration.ConfigureDataTable(reader)
					: null;
				if (tableConfiguration == null)
					tableConfiguration = new ExcelDataTableConfiguration();
				result.Tables.Add(ReadSheet(reader, configuration.UseColumnDataType, tableConfiguration.UseHeaderRow));
			}
			while (reader.NextResult());
			result.AcceptChanges();
			return result;
		}

		static DataTable ReadSheet(IExcelDataReader reader, bool useColumnDataType, bool useHeaderRow)
		{
			var table = new DataTable(reader.Name ?? string.Empty);
			int fieldCount = reader.FieldCount;
			var rows = new List<object[]>();
			string[] headers = null;

			while (reader.Read())
			{
				var values = new object[fieldCount];
				for (int i = 0; i < fieldCount; i++)
					values[i] = reader.GetValue(i) ?? DBNull.Value;
				if (useHeaderRow && headers == null)
				{
					headers = new string[fieldCount];
					for (int i = 0; i < fieldCount; i++)
						headers[i] = values[i] == DBNull.Value ? null : Convert.ToString(values[i]);
					continue;
				}
				rows.Add(values);
			}

			for (int i = 0; i < fieldCount; i++)
			{
				string name = headers != null ? headers[i] : null;
				if (string.IsNullOrWhiteSpace(name))
					name = "Column" + (i + 1);
				table.Columns.Add(UniqueName(table, name), useColumnDataType ? ColumnType(rows, i) : typeof(object));
			}

			table.BeginLoadData();
			foreach (object[] values in rows)
				table.Rows.Add(values);
			table.EndLoadData();
			return table;
		}

		/// <summary>The name itself when free, else the name with _1, _2 ... added.</summary>
		static string UniqueName(DataTable table, string name)
		{
			if (!table.Columns.Contains(name))
				return name;
			for (int n = 1; ; n++)
			{
				string candidate = name + "_" + n;
				if (!table.Columns.Contains(candidate))
					return candidate;
			}
		}

		/// <summary>The type all non-empty values of column i share, or object.</summary>
		static Type ColumnType(List<object[]> rows, int i)
		{
			Type type = null;
			foreach (object[] values in rows)
			{
				if (values[i] == DBNull.Value)
					continue;
				Type valueType = values[i].GetType();
				if (type == null)
					type = valueType;
				else if (type != valueType)
					return typeof(object);
			}
			return type ?? typeof(object);
		}
	}
}
