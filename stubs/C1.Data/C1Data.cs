// Stand-in for ComponentOne C1.Data (C1DataRow, DataSetEventArgs, DataSetEventStatusEnum), C1.Data.Express
// (C1ExpressConnection, C1ExpressTable) and C1.Data.SchemaObjects.ConnectionTypeEnum: each registered table is
// a System.Data table that Fill loads (with its FillFilter as WHERE clause) from the SQLite file named by
// "Data Source=" in the connection string, and Update writes back (new identity values read into the rows).
// The schema comes from the database (PRAGMA table_info): declared types give the column types as in
// Mono.Data.Sqlite (INTEGER -> Int64, INT -> Int32, BOOLEAN/BIT -> Boolean, DATETIME -> DateTime).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using C1.Data.SchemaObjects;
using Mono.Data.Sqlite;

[assembly: InternalsVisibleTo("C1.Win.C1FlexGrid")]

namespace C1.Data.SchemaObjects
{
    public enum ConnectionTypeEnum { OleDb, SqlServer }
}

namespace C1.Data
{
    public enum DataSetEventStatusEnum { ErrorOccurred, Recovering }

    public class DataSetEventArgs : EventArgs
    {
        public DataSetEventArgs(Exception error) { Error = error; }
        public Exception Error { get; }
        public DataSetEventStatusEnum Status { get; set; }
    }

    public delegate void DataSetEventHandler(object sender, DataSetEventArgs e);

    public class C1DataRow : DataRow
    {
        internal C1DataRow(DataRowBuilder builder) : base(builder) { }
        internal bool IsNew;

        // A row from AddNew joins its table when the code ends it with EndEdit, and becomes the current row.
        // (A row that a later Fill removed stays out.)
        public new void EndEdit()
        {
            if (IsNew && RowState == DataRowState.Detached)
            {
                IsNew = false;
                Table.Rows.Add(this);
                ((C1DataTable)Table).Owner?.MoveTo(this);
            }
            else if (RowState != DataRowState.Detached) base.EndEdit();
        }
    }

    public class C1DataTable : DataTable
    {
        internal Express.C1ExpressTable Owner;
        protected override Type GetRowType() => typeof(C1DataRow);
        protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new C1DataRow(builder);

        public C1DataRow AddNew()
        {
            var row = (C1DataRow)NewRow();
            row.IsNew = true;
            Owner?.SetPending(row);
            return row;
        }
    }
}

namespace C1.Data.Express
{
    public class C1ExpressConnection : Component, ISupportInitialize
    {
        internal readonly List<C1ExpressTable> Tables = new List<C1ExpressTable>();

        public Control BindingContextCtrl { get; set; }
        public string ConnectionString { get; set; } = "";
        public ConnectionTypeEnum ConnectionType { get; set; } = ConnectionTypeEnum.OleDb;
        public Bitmap DummyImage { get; set; }
        public CultureInfo Locale { get; set; }
        public string SerializedRelations { get; set; }
        public string SerializedSchemaXML { get; set; }
        public event DataSetEventHandler Error;

        // The schema is read from the database at Fill, so no serialized schema is kept.
        public string GetSchemaFromResources(ResourceManager resources, string name, object form) => "";
        public void BeginInit() { }
        public void EndInit() { }

        public void Fill()
        {
            try { Run(c => { foreach (var t in Tables) t.Load(c); }); }
            finally { foreach (var t in Tables) t.AfterFill(); }
        }

        public void Update() => Update(Tables);

        internal void Update(IList<C1ExpressTable> tables)
        {
            if (!tables.Any(t => t.HasChanges)) return;
            Run(c =>
            {
                using (var tx = c.BeginTransaction())
                {
                    foreach (var t in tables) t.Save(c, tx);
                    tx.Commit();
                }
            });
            foreach (var t in tables) t.DataTable.AcceptChanges();
        }

        // Runs the work on an open connection; on a failure raises Error and tries again while the handler
        // answers Recovering (e.g. after it has set a good ConnectionString).
        void Run(Action<SqliteConnection> work)
        {
            while (true)
            {
                try
                {
                    using (var c = Open()) work(c);
                    return;
                }
                catch (Exception ex)
                {
                    var e = new DataSetEventArgs(ex);
                    Error?.Invoke(this, e);
                    if (e.Status != DataSetEventStatusEnum.Recovering) throw;
                }
            }
        }

        SqliteConnection Open()
        {
            var m = Regex.Match(ConnectionString ?? "", @"Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase);
            string file = m.Success ? m.Groups[1].Value.Trim().Replace('\\', '/') : "";
            if (file.Length == 0 || !File.Exists(file))
                throw new InvalidOperationException("The database file '" + file + "' does not exist.");
            var c = new SqliteConnection("Data Source=" + file);
            c.Open();
            return c;
        }
    }

    public class C1ExpressTable : Component, ISupportInitialize
    {
        C1ExpressConnection connection;
        int position = -1;
        bool filling;
        C1DataRow pending;

        public C1ExpressTable()
        {
            DataTable = new C1DataTable { Owner = this };
            // Deleting the current row leaves it: with UpdateLeavingRow the deletion is written once the
            // code that deleted it has returned to the message loop.
            DataTable.RowDeleting += (s, e) =>
            {
                if (UpdateLeavingRow && e.Row == CurrentRow && connection != null && BindingContextCtrl != null && BindingContextCtrl.IsHandleCreated)
                    BindingContextCtrl.BeginInvoke((MethodInvoker)(() => connection.Update(new[] { this })));
            };
        }

        public C1DataTable DataTable { get; }
        public Control BindingContextCtrl { get; set; }
        public string ConnectionString { get; set; }
        public Bitmap DummyImage { get; set; }
        public string FullComponentName { get; set; }
        public string SchemaTableName { get; set; }
        public string TableViewName { get; set; }
        public bool UpdateLeavingRow { get; set; }
        public string SerializedSchemaXML { get; set; }
        public string FillFilter { get; set; }
        public string GetSchemaFromResources(ResourceManager resources, string name, object form) => "";
        public void BeginInit() { }
        public void EndInit() { }

        public C1ExpressConnection ConnectionComponent
        {
            get => connection;
            set { connection?.Tables.Remove(this); connection = value; value?.Tables.Add(this); }
        }

        // The row just made by AddNew (until it is ended), else the row at Position in the default view.
        public C1DataRow CurrentRow
        {
            get
            {
                if (pending != null) return pending;
                var view = DataTable.DefaultView;
                return position >= 0 && position < view.Count ? (C1DataRow)view[position].Row : null;
            }
        }

        internal event EventHandler PositionChanged;

        // Index of the current row in DataTable.DefaultView (-1: none); the grid bound to this table moves it.
        internal int Position
        {
            get => position;
            set
            {
                if (filling || value == position && pending == null) return;
                var left = CurrentRow;
                position = value;
                pending = null;
                if (UpdateLeavingRow && left != null && left != CurrentRow && connection != null) connection.Update(new[] { this });
                PositionChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        internal bool HasChanges => DataTable.Rows.Cast<DataRow>().Any(r => r.RowState != DataRowState.Unchanged);
        internal void SetPending(C1DataRow row) => pending = row;

        internal void MoveTo(C1DataRow row)
        {
            pending = null;
            var view = DataTable.DefaultView;
            for (int i = view.Count - 1; i >= 0; i--)
                if (view[i].Row == row) { position = i; break; }
            PositionChanged?.Invoke(this, EventArgs.Empty);
        }

        string Name => SchemaTableName ?? TableViewName;

        internal void Load(SqliteConnection c)
        {
            filling = true;
            if (DataTable.Columns.Count == 0) ReadSchema(c);
            string sql = "SELECT * FROM [" + Name + "]" + (string.IsNullOrEmpty(FillFilter) ? "" : " WHERE " + FillFilter);
            DataTable.BeginLoadData();
            try
            {
                DataTable.Clear();
                using (var cmd = new SqliteCommand(sql, c))
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        var row = DataTable.NewRow();
                        for (int i = 0; i < r.FieldCount; i++)
                        {
                            var col = DataTable.Columns[r.GetName(i)];
                            if (col != null) row[col] = ToType(r.GetValue(i), col.DataType);
                        }
                        DataTable.Rows.Add(row);
                    }
            }
            finally { DataTable.EndLoadData(); }
            DataTable.AcceptChanges();
        }

        internal void AfterFill()
        {
            filling = false;
            pending = null;
            int n = DataTable.DefaultView.Count;
            position = n == 0 ? -1 : Math.Max(0, Math.Min(position, n - 1));
            PositionChanged?.Invoke(this, EventArgs.Empty);
        }

        void ReadSchema(SqliteConnection c)
        {
            var keys = new List<DataColumn>();
            using (var cmd = new SqliteCommand("PRAGMA table_info([" + Name + "])", c))
            using (var r = cmd.ExecuteReader())
                while (r.Read())  // cid, name, type, notnull, dflt_value, pk
                {
                    var col = DataTable.Columns.Add(Convert.ToString(r.GetValue(1)), ColumnType(Convert.ToString(r.GetValue(2))));
                    object dflt = Literal(Convert.ToString(r.GetValue(4)));
                    if (dflt != null) col.DefaultValue = ToType(dflt, col.DataType);
                    if (Convert.ToInt32(r.GetValue(5)) > 0) keys.Add(col);
                }
            if (DataTable.Columns.Count == 0) throw new DataException("The database has no table '" + Name + "'.");
            DataTable.PrimaryKey = keys.ToArray();
            if (keys.Count == 1 && (keys[0].DataType == typeof(long) || keys[0].DataType == typeof(int)))
            {
                // New rows get temporary negative keys until Update reads the real ones.
                keys[0].AutoIncrement = true;
                keys[0].AutoIncrementSeed = -1;
                keys[0].AutoIncrementStep = -1;
            }
        }

        static Type ColumnType(string declared)
        {
            string t = declared.ToUpperInvariant();
            if (t.Contains("BOOL") || t.Contains("BIT") || t.Contains("YESNO")) return typeof(bool);
            if (t.Contains("INTEGER") || t.Contains("BIGINT")) return typeof(long);
            if (t.Contains("INT")) return typeof(int);
            if (t.Contains("DATE") || t.Contains("TIME")) return typeof(DateTime);
            if (t.Contains("REAL") || t.Contains("FLOA") || t.Contains("DOUB")) return typeof(double);
            if (t.Contains("DEC") || t.Contains("NUMERIC") || t.Contains("MONEY") || t.Contains("CURRENCY")) return typeof(decimal);
            if (t.Contains("BLOB") || t.Contains("BINARY") || t.Contains("IMAGE")) return typeof(byte[]);
            return typeof(string);
        }

        // A constant DEFAULT ('text', a number, TRUE/FALSE); an expression gives null (left to the database).
        static object Literal(string s)
        {
            if (s.Length >= 2 && s[0] == '\'' && s[s.Length - 1] == '\'') return s.Substring(1, s.Length - 2).Replace("''", "'");
            if (decimal.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out decimal d)) return d;
            if (bool.TryParse(s, out bool b)) return b;
            return null;
        }

        internal static object ToType(object v, Type t)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (t.IsInstanceOfType(v)) return v;
            if (t == typeof(bool) && v is string s)
                return long.TryParse(s, out long n) ? n != 0 : bool.Parse(s);
            if (t == typeof(DateTime) && v is string ds) return DateTime.Parse(ds, CultureInfo.InvariantCulture);
            if (t == typeof(byte[]) && v is string bs) return System.Text.Encoding.UTF8.GetBytes(bs);
            if (t == typeof(string) && v is byte[] bytes) return System.Text.Encoding.UTF8.GetString(bytes);
            return Convert.ChangeType(v, t, CultureInfo.InvariantCulture);
        }

        // Writes deleted, changed and added rows (in that order); an added row's identity is read back.
        internal void Save(SqliteConnection c, SqliteTransaction tx)
        {
            var keys = DataTable.PrimaryKey;
            if (keys.Length == 0) throw new DataException("Table '" + Name + "' has no primary key.");
            var identity = keys.Length == 1 && keys[0].AutoIncrement ? keys[0] : null;
            string where = " WHERE " + string.Join(" AND ", keys.Select((k, i) => "[" + k.ColumnName + "] = @k" + i));
            var rows = DataTable.Rows.Cast<DataRow>().ToList();
            foreach (var row in rows.Where(r => r.RowState == DataRowState.Deleted))
                Exec(c, tx, "DELETE FROM [" + Name + "]" + where, null, keys.Select(k => row[k, DataRowVersion.Original]).ToArray());
            var others = DataTable.Columns.Cast<DataColumn>().Where(col => !keys.Contains(col)).ToList();
            foreach (var row in rows.Where(r => r.RowState == DataRowState.Modified))
                Exec(c, tx, "UPDATE [" + Name + "] SET " + string.Join(", ", others.Select((col, i) => "[" + col.ColumnName + "] = @p" + i)) + where,
                    others.Select(col => row[col]).ToArray(), keys.Select(k => row[k, DataRowVersion.Original]).ToArray());
            foreach (var row in rows.Where(r => r.RowState == DataRowState.Added))
            {
                // Null columns are left out, so the database's defaults apply.
                var cols = DataTable.Columns.Cast<DataColumn>().Where(col => col != identity && !(row[col] is DBNull)).ToList();
                string sql = cols.Count == 0 ? "INSERT INTO [" + Name + "] DEFAULT VALUES"
                    : "INSERT INTO [" + Name + "] (" + string.Join(", ", cols.Select(col => "[" + col.ColumnName + "]")) + ") VALUES ("
                      + string.Join(", ", cols.Select((col, i) => "@p" + i)) + ")";
                Exec(c, tx, sql, cols.Select(col => row[col]).ToArray(), null);
                if (identity != null)
                    using (var cmd = new SqliteCommand("SELECT last_insert_rowid()", c, tx))
                        row[identity] = ToType(cmd.ExecuteScalar(), identity.DataType);
            }
        }

        static void Exec(SqliteConnection c, SqliteTransaction tx, string sql, object[] values, object[] keys)
        {
            using (var cmd = new SqliteCommand(sql, c, tx))
            {
                for (int i = 0; values != null && i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
                for (int i = 0; keys != null && i < keys.Length; i++) cmd.Parameters.AddWithValue("@k" + i, keys[i]);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
