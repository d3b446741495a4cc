// Stand-in for the Raldevio Universe framework data layer (Raldevio.Universe.Kernel.Data): the Database
// access point over MySqlConnector (database `universe` on the project's MariaDB), value readers, and the
// DataSet helper the entity managers fill their DataSets through. Values always go in as parameters.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using MySqlConnector;

namespace Raldevio.Universe.Kernel.Data
{
    public enum DataSetHelperUpdateMode { Default = 0, UseCurrentTransaction }
    public enum DataSetUpdateTarget { All = 0 }
    public enum EntityManagerManagerTransactionMode { Default = 0 }
    public enum MultiTableDSHelperMode { StandAlone = 0, OneQuery, ChildAsTablePerChild, AsFirstClass, AllRequestsInOneStatement }

    public class RecordNotFoundException : Exception
    {
        public RecordNotFoundException() { }
    }

    [AttributeUsage(AttributeTargets.All, AllowMultiple = true)]
    public class ManagerAPIAttribute : Attribute { }

    /// <summary>The application's database: one connection per thread, an optional current transaction,
    /// and the readers that turn column values into .NET values.</summary>
    public class Database
    {
        public static readonly DateTime DATETIME_DEF_VALUE_FOR_DBNULL = DateTime.MinValue;

        /// <summary>MySqlConnector connection string; the host sets it (default: MariaDB on 127.0.0.1:3307, database universe).</summary>
        public static string ConnectionString { get; set; } =
            "Server=127.0.0.1;Port=" + (Environment.GetEnvironmentVariable("MARIADB_PORT") ?? "3307") + ";User ID=pay;Password=pay;Database=universe";

        static readonly Database s_Instance = new Database();
        public static Database Instance => s_Instance;

        [ThreadStatic] static MySqlConnection t_Connection;
        [ThreadStatic] static MySqlTransaction t_Transaction;

        public MySqlTransaction CurrentTransaction => t_Transaction;

        public MySqlConnection Connection
        {
            get
            {
                if (t_Connection == null || t_Connection.State != ConnectionState.Open)
                {
                    t_Connection = new MySqlConnection(ConnectionString);
                    t_Connection.Open();
                }
                return t_Connection;
            }
        }

        public void BeginNewTransaction() { if (t_Transaction == null) t_Transaction = Connection.BeginTransaction(); }
        public void CommitTransaction() { var t = t_Transaction; t_Transaction = null; t?.Commit(); }
        public void RollbackTransaction() { var t = t_Transaction; t_Transaction = null; t?.Rollback(); }

        public MySqlCommand CreateCommand(string sql, IEnumerable<KeyValuePair<string, object>> parameters = null)
        {
            var cmd = new MySqlCommand(sql, Connection, t_Transaction);
            if (parameters != null)
                foreach (var p in parameters) cmd.Parameters.AddWithValue(p.Key, p.Value ?? DBNull.Value);
            return cmd;
        }

        public int ExecuteNonQuery(string sql, IEnumerable<KeyValuePair<string, object>> parameters = null)
        {
            using (var cmd = CreateCommand(sql, parameters)) return cmd.ExecuteNonQuery();
        }

        public object ExecuteScalar(string sql, IEnumerable<KeyValuePair<string, object>> parameters = null)
        {
            using (var cmd = CreateCommand(sql, parameters)) return cmd.ExecuteScalar();
        }

        /// <summary>Reads the rows of a query into a table, adding columns the table lacks.</summary>
        public void Fill(DataTable table, string sql, IEnumerable<KeyValuePair<string, object>> parameters = null)
        {
            using (var cmd = CreateCommand(sql, parameters))
            using (var da = new MySqlDataAdapter(cmd))
            {
                var tmp = new DataTable();
                da.Fill(tmp);
                foreach (DataColumn c in tmp.Columns)
                    if (!table.Columns.Contains(c.ColumnName)) table.Columns.Add(c.ColumnName, c.DataType);
                bool ec = table.DataSet?.EnforceConstraints ?? false;
                if (table.DataSet != null) table.DataSet.EnforceConstraints = false;
                try
                {
                    table.BeginLoadData();
                    foreach (DataRow src in tmp.Rows)
                    {
                        DataRow r = table.NewRow();
                        foreach (DataColumn c in tmp.Columns)
                        {
                            DataColumn dc = table.Columns[c.ColumnName];
                            object v = src[c];
                            if (v != DBNull.Value && dc.DataType != v.GetType())
                                try { v = Convert.ChangeType(v, dc.DataType); } catch (Exception) { }
                            bool ro = dc.ReadOnly; dc.ReadOnly = false; r[dc] = v; dc.ReadOnly = ro;
                        }
                        table.Rows.Add(r);
                        r.AcceptChanges();
                    }
                    table.EndLoadData();
                }
                finally { if (table.DataSet != null) table.DataSet.EnforceConstraints = ec; }
            }
        }

        #region value readers
        static bool IsNull(object v) => v == null || v == DBNull.Value;
        public static string GetStringValue(object v) => IsNull(v) ? null : Convert.ToString(v);
        public static bool GetBooleanValue(object v)
        {
            if (IsNull(v)) return false;
            if (v is bool b) return b;
            if (v is string s) return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("Y", StringComparison.OrdinalIgnoreCase);
            return Convert.ToInt64(v) != 0;
        }
        public static short GetInt16Value(object v) => IsNull(v) ? (short)0 : Convert.ToInt16(v);
        public static int GetInt32Value(object v) => IsNull(v) ? 0 : Convert.ToInt32(v);
        public static int? GetInt32ValueNullable(object v) => IsNull(v) ? (int?)null : Convert.ToInt32(v);
        public static long GetInt64Value(object v) => IsNull(v) ? 0L : Convert.ToInt64(v);
        public static decimal GetDecimalValue(object v) => IsNull(v) ? 0m : Convert.ToDecimal(v);
        public static DateTime GetDateTimeValue(object v) => IsNull(v) ? DATETIME_DEF_VALUE_FOR_DBNULL : Convert.ToDateTime(v);
        #endregion
    }

    /// <summary>Fills an entity manager's DataSet: the main table through its base query (narrowed by a
    /// filter), then each child table for the loaded main rows; writes the DataSet's changes back.</summary>
    public class DataSetHelper
    {
        public DataSetHelper(DataSet ds) { DataSet = ds; }
        public DataSet DataSet { get; }
        public MultiTableDSHelperMode MultiTableMode { get; set; }
        public string MainTable { get; private set; }
        public string MainQuery { get; private set; }

        /// <summary>Sets the main table and the query that selects its rows (no rows are read yet).</summary>
        public void CreateAndFillDs(string mainTable, string table, string sql)
        {
            MainTable = table ?? mainTable;
            MainQuery = sql;
            if (!DataSet.Tables.Contains(MainTable)) DataSet.Tables.Add(MainTable);
        }

        public DataTable Main => DataSet.Tables[MainTable];

        /// <summary>Child tables of the main table: every other table of the DataSet.</summary>
        public IEnumerable<DataTable> ChildTables()
        {
            foreach (DataTable t in DataSet.Tables)
                if (t.TableName != MainTable) yield return t;
        }

        /// <summary>How a child table joins the main table: the columns of its DataSet relation, else the
        /// main key column when the child has it.</summary>
        public (DataColumn parent, DataColumn child) Link(DataTable child, string mainKey)
        {
            foreach (DataRelation r in DataSet.Relations)
                if (r.ParentTable == Main && r.ChildTable == child && r.ParentColumns.Length == 1)
                    return (r.ParentColumns[0], r.ChildColumns[0]);
            if (mainKey != null && Main.Columns.Contains(mainKey) && child.Columns.Contains(mainKey))
                return (Main.Columns[mainKey], child.Columns[mainKey]);
            return (null, null);
        }

        /// <summary>The rows of a child table that belong to a main row.</summary>
        public IEnumerable<DataRow> ChildRows(DataRow main, DataTable child, string mainKey)
        {
            var (pc, cc) = Link(child, mainKey);
            if (pc == null) return Enumerable.Empty<DataRow>();
            object v = main.RowState == DataRowState.Deleted ? main[pc, DataRowVersion.Original] : main[pc];
            return child.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && Equals(r[cc], v)).ToList();
        }

        /// <summary>The key a child row is written by: its primary key, its generated column, its unique column.</summary>
        public static string ChildKey(DataTable t)
        {
            if (t.PrimaryKey != null && t.PrimaryKey.Length == 1) return t.PrimaryKey[0].ColumnName;
            DataColumn auto = t.Columns.Cast<DataColumn>().FirstOrDefault(c => c.AutoIncrement);
            if (auto != null) return auto.ColumnName;
            var uc = t.Constraints.OfType<UniqueConstraint>().FirstOrDefault(u => u.Columns.Length == 1);
            return uc?.Columns[0].ColumnName;
        }

        /// <summary>Reads the main rows that the WHERE text selects, and the child rows that belong to them.</summary>
        public void Fill(string where, IList<KeyValuePair<string, object>> parameters, string mainKey)
        {
            DataTable main = Main;
            string sql = MainQuery ?? ("SELECT * FROM " + MainTable);
            if (!string.IsNullOrEmpty(where))
                sql = "SELECT * FROM (" + sql + ") M WHERE " + where;
            Database.Instance.Fill(main, sql, parameters);
            foreach (DataTable child in ChildTables())
            {
                var (pc, cc) = Link(child, mainKey);
                if (pc == null) continue;
                var keys = main.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).Select(r => r[pc]).Where(k => k != DBNull.Value).Distinct().ToList();
                var known = new HashSet<object>(child.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).Select(r => r[cc]));
                keys = keys.Where(k => !known.Contains(k)).ToList();
                for (int i = 0; i < keys.Count; i += 500)
                {
                    var ps = keys.Skip(i).Take(500).Select((k, j) => new KeyValuePair<string, object>("@k" + j, k)).ToList();
                    Database.Instance.Fill(child, "SELECT * FROM " + child.TableName + " WHERE `" + cc.ColumnName + "` IN (" + string.Join(",", ps.Select(p => p.Key)) + ")", ps);
                }
            }
        }

        /// <summary>Writes the inserted, changed and deleted rows of the main table and its children.</summary>
        public void Update(string mainKey)
        {
            DataTable main = Main;
            var children = ChildTables().Where(c => Link(c, mainKey).parent != null).ToList();
            // deletes: children first
            foreach (DataTable t in children)
                foreach (DataRow r in t.Rows.Cast<DataRow>().Where(x => x.RowState == DataRowState.Deleted).ToList())
                    DeleteRow(t, r, ChildKey(t) ?? Link(t, mainKey).child.ColumnName);
            foreach (DataRow r in main.Rows.Cast<DataRow>().Where(x => x.RowState == DataRowState.Deleted).ToList())
                DeleteRow(main, r, mainKey);
            foreach (DataRow r in main.Rows.Cast<DataRow>().Where(x => x.RowState == DataRowState.Added || x.RowState == DataRowState.Modified).ToList())
            {
                var before = children.ToDictionary(c => c, c => ChildRows(r, c, mainKey).ToList());
                WriteRow(main, r, mainKey);
                foreach (var kv in before)
                {
                    var (pc, cc) = Link(kv.Key, mainKey);
                    foreach (DataRow cr in kv.Value) if (!Equals(cr[cc], r[pc])) Set(cr, cc, r[pc]);
                }
            }
            foreach (DataTable c in children)
                foreach (DataRow cr in c.Rows.Cast<DataRow>().Where(x => x.RowState == DataRowState.Added || x.RowState == DataRowState.Modified).ToList())
                    WriteRow(c, cr, ChildKey(c) ?? Link(c, mainKey).child.ColumnName);
            DataSet.AcceptChanges();
        }

        static void Set(DataRow r, DataColumn c, object v) { bool ro = c.ReadOnly; c.ReadOnly = false; r[c] = v; c.ReadOnly = ro; }

        static bool IsUnsetKey(object v) => v == null || v == DBNull.Value || (v is IConvertible && !(v is string) && Convert.ToDecimal(v) <= 0);

        void WriteRow(DataTable t, DataRow r, string key)
        {
            var cols = t.Columns.Cast<DataColumn>().Where(c => c.Expression == "").ToList();
            var ps = new List<KeyValuePair<string, object>>();
            if (r.RowState == DataRowState.Added)
            {
                // a key the DataSet numbers itself, or one not yet set, is numbered by the database
                bool generate = key != null && t.Columns[key].DataType != typeof(string) && (t.Columns[key].AutoIncrement || IsUnsetKey(r[key]));
                var ins = cols.Where(c => !(generate && c.ColumnName == key)).ToList();
                for (int i = 0; i < ins.Count; i++) ps.Add(new KeyValuePair<string, object>("@p" + i, r[ins[i]]));
                Database.Instance.ExecuteNonQuery("INSERT INTO " + t.TableName + " (" + string.Join(",", ins.Select(c => "`" + c.ColumnName + "`")) + ") VALUES (" + string.Join(",", ps.Select(p => p.Key)) + ")", ps);
                if (generate)
                    Set(r, t.Columns[key], Convert.ChangeType(Database.Instance.ExecuteScalar("SELECT LAST_INSERT_ID()"), t.Columns[key].DataType));
            }
            else if (r.RowState == DataRowState.Modified && key != null)
            {
                var upd = cols.Where(c => c.ColumnName != key).ToList();
                for (int i = 0; i < upd.Count; i++) ps.Add(new KeyValuePair<string, object>("@p" + i, r[upd[i]]));
                ps.Add(new KeyValuePair<string, object>("@key", r[key, DataRowVersion.Original]));
                Database.Instance.ExecuteNonQuery("UPDATE " + t.TableName + " SET " + string.Join(",", upd.Select((c, i) => "`" + c.ColumnName + "`=@p" + i)) + " WHERE `" + key + "`=@key", ps);
            }
        }

        void DeleteRow(DataTable t, DataRow r, string key)
        {
            if (key == null || !t.Columns.Contains(key)) return;
            Database.Instance.ExecuteNonQuery("DELETE FROM " + t.TableName + " WHERE `" + key + "`=@key",
                new[] { new KeyValuePair<string, object>("@key", r[key, DataRowVersion.Original]) });
        }
    }

    /// <summary>Filter on the primary key alone.</summary>
    public class SimplePKFilter : Raldevio.Universe.Core.DbInteraction.Filters.BaseFilter
    {
        public SimplePKFilter() { }
    }
}
