using System;
using System.Data.SqlServerCe;

namespace ScanLink
{
	/// <summary>
	/// One statement at a time on the database: Execute runs a query (or any SQL, or a built
	/// command) whose rows Read steps through and the fetch methods read; ExecuteNonQuery runs SQL
	/// or a built command. The background thread's statements use their own connection.
	/// </summary>
	internal class SqlStmt
	{
		private SqlCeConnection conn;
		private SqlCeDataReader reader = null;

		public SqlStmt() : this(false) { }

		public SqlStmt(bool backThread)
		{
			conn = DbFunc.Connection(backThread);
		}

		public void Execute(string sql)
		{
			Execute(new SqlCeCommand(sql));
		}

		public void Execute(SqlCeCommand cmd)
		{
			Close();
			cmd.Connection = conn;
			reader = cmd.ExecuteReader();
		}

		public bool Read()
		{
			return reader.Read();
		}

		// The column's text as stored, "" for NULL.
		public string fetchFull(string column)
		{
			return Convert.ToString(reader[column]);
		}

		public string fetch(string column)
		{
			return fetchFull(column).Trim();
		}

		public int fetchInt(string column)
		{
			return (int)fetchInt64(column);
		}

		public long fetchInt64(string column)
		{
			return reader[column] is DBNull ? 0 : Convert.ToInt64(reader[column]);
		}

		public bool fetchBool(string column)
		{
			return !(reader[column] is DBNull) && Convert.ToBoolean(reader[column]);
		}

		public DateTime fetchDateTime(string column)
		{
			return Convert.ToDateTime(reader[column]);
		}

		public int ExecuteNonQuery(string sql)
		{
			return ExecuteNonQuery(new SqlCeCommand(sql));
		}

		public int ExecuteNonQuery(SqlCeCommand cmd)
		{
			cmd.Connection = conn;
			return cmd.ExecuteNonQuery();
		}

		public void Close()
		{
			if (reader != null)
				reader.Close();
			reader = null;
		}
	}
}
