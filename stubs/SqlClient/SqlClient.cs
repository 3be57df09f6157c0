// Stand-in for System.Data.SqlClient (the SQL Server client) as MonitorRequest / MonitorRule use it:
// SqlConnection, SqlCommand, SqlParameter(s), SqlDataReader. Compiled into ZALTETIXCommon; it hands
// on to SQLite through Mono.Data.Sqlite on the file named by the connection string's Data Source
// (backslashes taken as path separators). The given T-SQL runs as written with its named @ parameters;
// scope_identity() and @@IDENTITY become last_insert_rowid(), the id just inserted.
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlClient
{
	public class SqlConnection : IDisposable
	{
		internal readonly SqliteConnection Inner;

		public SqlConnection(string connectionString)
		{
			Match m = Regex.Match(connectionString, @"Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase);
			if (!m.Success) throw new ArgumentException("Data Source missing: " + connectionString);
			Inner = new SqliteConnection("Data Source=" + m.Groups[1].Value.Trim().Replace('\\', Path.DirectorySeparatorChar));
		}

		public void Open() { Inner.Open(); }
		public void Close() { Inner.Close(); }
		public void Dispose() { Inner.Dispose(); }
	}

	public class SqlParameter
	{
		public string ParameterName;
		public object Value;
		public SqlParameter(string parameterName, object value) { ParameterName = parameterName; Value = value; }
	}

	public class SqlParameterCollection : List<SqlParameter> { }

	public class SqlCommand
	{
		public SqlConnection Connection;
		public string CommandText;
		public CommandType CommandType = CommandType.Text;
		public readonly SqlParameterCollection Parameters = new SqlParameterCollection();

		public SqlCommand() { }
		public SqlCommand(string commandText, SqlConnection connection) { CommandText = commandText; Connection = connection; }

		public int ExecuteNonQuery() { using (SqliteCommand c = Make()) return c.ExecuteNonQuery(); }
		public object ExecuteScalar() { using (SqliteCommand c = Make()) return c.ExecuteScalar(); }
		public SqlDataReader ExecuteReader() { SqliteCommand c = Make(); return new SqlDataReader(c, c.ExecuteReader()); }

		private SqliteCommand Make()
		{
			SqliteCommand c = Connection.Inner.CreateCommand();
			c.CommandText = Regex.Replace(CommandText, @"scope_identity\(\)|@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase);
			foreach (SqlParameter p in Parameters)
				c.Parameters.Add(new SqliteParameter(p.ParameterName, p.Value ?? DBNull.Value));
			return c;
		}
	}

	public class SqlDataReader
	{
		private readonly SqliteCommand command;
		private readonly SqliteDataReader reader;

		internal SqlDataReader(SqliteCommand command, SqliteDataReader reader) { this.command = command; this.reader = reader; }

		public bool Read() { return reader.Read(); }
		public object this[int i] { get { return reader[i]; } }
		public void Close() { reader.Close(); command.Dispose(); }
	}
}
