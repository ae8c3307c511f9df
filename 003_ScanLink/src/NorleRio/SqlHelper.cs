using System;
using System.Collections;
using System.Data.SqlServerCe;

namespace NorleRio
{
	/// <summary>
	/// Gathers column values for one row and builds the parameterised INSERT that stores them.
	/// </summary>
	public class SqlHelper
	{
		private ArrayList columns = new ArrayList();
		private ArrayList values = new ArrayList();

		public void Add(string column, object value)
		{
			columns.Add(column);
			values.Add(value);
		}

		// "INSERT INTO t" gives "INSERT INTO t (a, b) VALUES (@p0, @p1)" with a and b's values.
		public SqlCeCommand BuildInsert(string insertInto)
		{
			string[] names = new string[values.Count];
			for (int i = 0; i < names.Length; i++)
				names[i] = "@p" + i;
			SqlCeCommand cmd = new SqlCeCommand(insertInto + " (" + string.Join(", ", (string[])columns.ToArray(typeof(string))) +
				") VALUES (" + string.Join(", ", names) + ")");
			for (int i = 0; i < names.Length; i++)
				cmd.Parameters.AddWithValue(names[i], values[i]);
			return cmd;
		}

		public void Clear()
		{
			columns.Clear();
			values.Clear();
		}
	}
}
