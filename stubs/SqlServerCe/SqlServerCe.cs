// Stand-in for SQL Server Compact (System.Data.SqlServerCe), handing on to Mono's Mono.Data.Sqlite.
// It speaks what the suite's SQL uses of SQL CE's dialect: {d '...'} and {ts '...'} escapes,
// dates compared as dates (kept as 'yyyy-MM-dd HH:mm:ss' text, so yyyy/MM/dd literals are turned
// round), bit columns as 0 and 1, and IDENTITY columns. Device paths come with backslashes.
using System;
using System.Data;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public class SqlCeEngine
    {
        private readonly string connectionString;

        public SqlCeEngine(string connectionString)
        {
            this.connectionString = connectionString;
        }

        public void CreateDatabase()
        {
            SqliteConnection.CreateFile(new SqlCeConnection(connectionString).FileName);
        }
    }

    public class SqlCeConnection : IDisposable
    {
        internal readonly SqliteConnection Sqlite;
        internal readonly string FileName;

        public SqlCeConnection(string connectionString)
        {
            FileName = Regex.Match(connectionString, "Data Source *= *([^;]*)", RegexOptions.IgnoreCase).Groups[1].Value.Trim().Replace('\\', '/');
            Sqlite = new SqliteConnection("Data Source=" + FileName);
        }

        public void Open() { Sqlite.Open(); }
        public void Close() { Sqlite.Close(); }
        public void Dispose() { Sqlite.Dispose(); }
    }

    public class SqlCeCommand : IDisposable
    {
        private readonly SqliteCommand sqlite = new SqliteCommand();
        private readonly SqlCeParameterCollection parameters;
        private SqlCeConnection connection;

        public SqlCeCommand(string commandText)
        {
            CommandText = commandText;
            parameters = new SqlCeParameterCollection(sqlite.Parameters);
        }

        public SqlCeCommand(string commandText, SqlCeConnection connection) : this(commandText)
        {
            Connection = connection;
        }

        public string CommandText { get; set; }

        public SqlCeConnection Connection
        {
            get { return connection; }
            set { connection = value; sqlite.Connection = value.Sqlite; }
        }

        public SqlCeParameterCollection Parameters { get { return parameters; } }

        public int ExecuteNonQuery()
        {
            sqlite.CommandText = Dialect(CommandText);
            return sqlite.ExecuteNonQuery();
        }

        public SqlCeDataReader ExecuteReader()
        {
            sqlite.CommandText = Dialect(CommandText);
            return new SqlCeDataReader(sqlite.ExecuteReader());
        }

        public void Dispose() { sqlite.Dispose(); }

        private static string Dialect(string sql)
        {
            sql = Regex.Replace(sql, @"\{d '([^']*)'\}", "'$1 00:00:00'");
            sql = Regex.Replace(sql, @"\{ts '([^']*)'\}", "'$1'");
            sql = Regex.Replace(sql, @"'(\d{4})/(\d{2})/(\d{2})", "'$1-$2-$3");
            return Regex.Replace(sql, @"int IDENTITY(\(1, *1\))? PRIMARY KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase);
        }
    }

    public class SqlCeParameterCollection
    {
        private readonly SqliteParameterCollection sqlite;

        internal SqlCeParameterCollection(SqliteParameterCollection sqlite)
        {
            this.sqlite = sqlite;
        }

        public void AddWithValue(string parameterName, object value)
        {
            if (value is DateTime)
                value = ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss");
            else if (value is bool)
                value = (bool)value ? 1 : 0;
            sqlite.AddWithValue(parameterName, value);
        }
    }

    public class SqlCeDataReader : IDisposable
    {
        private readonly SqliteDataReader sqlite;

        internal SqlCeDataReader(SqliteDataReader sqlite)
        {
            this.sqlite = sqlite;
        }

        public bool Read() { return sqlite.Read(); }

        public object this[string name] { get { return sqlite.GetValue(sqlite.GetOrdinal(name)); } }

        public void Close() { sqlite.Close(); }
        public void Dispose() { sqlite.Dispose(); }
    }
}
