// Stand-in for the Raldevio Universe framework entity managers (Raldevio.Universe.Kernel.Entities): a
// manager keeps a typed DataSet of its table (and child tables), loads it through a filter, hands out
// entities bound to its rows, writes entity changes into the DataSet and the DataSet's changes into the
// database, and deletes. Locks, threading and version plumbing are plain.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;

namespace Raldevio.Universe.Kernel.Entities
{
    /// <summary>Reader/writer lock handing out disposable scopes.</summary>
    public class RWLock
    {
        readonly ReaderWriterLockSlim m_Lock = new ReaderWriterLockSlim(LockRecursionPolicy.SupportsRecursion);
        sealed class Scope : IDisposable { readonly Action m_Exit; public Scope(Action exit) { m_Exit = exit; } public void Dispose() => m_Exit(); }
        public IDisposable WaitToWrite() { m_Lock.EnterWriteLock(); return new Scope(m_Lock.ExitWriteLock); }
    }

    public abstract class BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor> : IEntityLookup
        where TEntity : BaseBaseEntity, new()
        where TDataSet : DataSet, new()
        where TFilter : BaseFilter, new()
        where TAccessor : BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor>.Accessor, new()
    {
        protected TDataSet m_DS;
        protected DataSetHelper m_DSHlpr;
        protected readonly RWLock RWLock = new RWLock();
        readonly Dictionary<object, TEntity> m_Instances = new Dictionary<object, TEntity>();
        bool m_Created;

        protected BaseEntityManagerReadOnly()
        {
            m_DS = new TDataSet();
            m_DSHlpr = new DataSetHelper(m_DS);
        }

        public TDataSet DataSet { get { EnsureCreated(); return m_DS; } }

        void EnsureCreated()
        {
            if (m_Created) return;
            m_Created = true;
            DoCreateAndFillDs();
            if (m_DSHlpr.MainTable == null)
            {
                string table = MainTableOfEntity() ?? (m_DS.Tables.Count > 0 ? m_DS.Tables[0].TableName : typeof(TEntity).Name);
                m_DSHlpr.CreateAndFillDs(table, table, "SELECT * FROM " + table);
            }
        }

        static TableBindingAttribute ClassBinding() =>
            typeof(TEntity).GetCustomAttributes(typeof(TableBindingAttribute), true).Cast<TableBindingAttribute>().FirstOrDefault();

        static string MainTableOfEntity()
        {
            var cb = ClassBinding();
            if (cb != null) return cb.Table;
            return BaseBaseEntity.Bindings(typeof(TEntity)).Select(b => b.binding.Table).FirstOrDefault();
        }

        /// <summary>Sets the main table and its base query; overridden by managers that narrow the rows.</summary>
        protected virtual void DoCreateAndFillDs() { }

        protected DataTable MainTable { get { EnsureCreated(); return m_DS.Tables[m_DSHlpr.MainTable]; } }

        /// <summary>Key column of the main table: the DataSet's key, the entity's class binding, the filter's key.</summary>
        protected internal string KeyColumn
        {
            get
            {
                DataTable t = MainTable;
                if (t.PrimaryKey != null && t.PrimaryKey.Length == 1) return t.PrimaryKey[0].ColumnName;
                var cb = ClassBinding();
                if (cb != null && cb.Table == t.TableName && cb.Column != null) return cb.Column;
                if (new TFilter().PK_Filter is FieldExpression fe) return fe.FieldName;
                return t.Columns.Count > 0 ? t.Columns[0].ColumnName : null;
            }
        }

        #region load

        public void Load() => Load(null, null);
        public void Load(TFilter filter) => Load(filter, null);
        public virtual void Load(TFilter filter, SortExpression sortExpr)
        {
            EnsureCreated();
            IsLoaded = true;
            DoLoad(filter, sortExpr);
        }
        /// <summary>Whether the manager has loaded rows (through any filter) yet.</summary>
        protected bool IsLoaded { get; private set; }
        public void ReLoad() => Load();

        /// <summary>Replaces the loaded rows with those the filter selects from the database.</summary>
        protected virtual void DoLoad(TFilter filter, SortExpression sortExpr)
        {
            m_Instances.Clear();
            bool ec = m_DS.EnforceConstraints;
            m_DS.EnforceConstraints = false;
            m_DS.Clear();
            var ps = new List<KeyValuePair<string, object>>();
            string where = filter?.BuildWhere(ps);
            m_DSHlpr.Fill(where, ps, KeyColumn);
            try { m_DS.EnforceConstraints = ec; } catch (ConstraintException) { }
        }

        #endregion

        #region rows and instances

        internal Func<string, DataRow> RowsOf(DataRow main)
        {
            string key = KeyColumn;
            return table =>
            {
                if (table == null || table == main.Table.TableName) return main;
                if (!m_DS.Tables.Contains(table)) return null;
                return m_DSHlpr.ChildRows(main, m_DS.Tables[table], key).FirstOrDefault();
            };
        }

        internal DataRow FindRow(object key)
        {
            string kc = KeyColumn;
            return MainTable.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && FieldExpression.Compare(r[kc], key) == 0);
        }

        /// <summary>The row of a table (the main one or a child) that holds an entity handed out by this manager.</summary>
        internal DataRow RowOf(TEntity instance, string table)
        {
            string kc = KeyColumn;
            DataRow main = MainTable.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && m_Instances.TryGetValue(r[kc], out TEntity x) && ReferenceEquals(x, instance));
            return main == null ? null : RowsOf(main)(table);
        }

        internal TEntity EntityOf(DataRow row)
        {
            object key = row[KeyColumn];
            if (m_Instances.TryGetValue(key, out TEntity e)) return e;
            e = new TEntity();
            e.LoadFromRows(RowsOf(row));
            e.IsNew = false;
            m_Instances[key] = e;
            return e;
        }

        public TEntity GetInstance(TKey key) => GetInstance(key, true);

        object IEntityLookup.FindInstance(object key) => key == null ? null : GetInstance((TKey)Convert.ChangeType(key, typeof(TKey)), false);

        /// <summary>The entity of a key among the loaded rows, else (when asked) read from the database;
        /// null when there is none.</summary>
        public virtual TEntity GetInstance(TKey key, bool loadIfNotLoaded)
        {
            EnsureCreated();
            if (key == null || (key is string ks && ks.Length == 0)) return null;
            DataRow row = FindRow(key);
            if (row == null && loadIfNotLoaded)
            {
                var f = new TFilter();
                var ps = new List<KeyValuePair<string, object>>();
                var kf = new FieldExpression(TypeDescriptor.String, MainTable.TableName, KeyColumn, "Key");
                m_DSHlpr.Fill(new CompareExpression(kf, "=", key).ToSql(ps), ps, KeyColumn);
                row = FindRow(key);
            }
            return row == null ? null : EntityOf(row);
        }

        /// <summary>An accessor over the loaded rows that meet the filter.</summary>
        public virtual TAccessor SearchLoaded(TFilter filter)
        {
            EnsureCreated();
            var rows = MainTable.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && (filter == null || filter.Evaluate(r))).ToList();
            return new TAccessor { m_Manager = this, m_Rows = rows };
        }

        public TAccessor GetAccessorForAllInstances() => SearchLoaded(null);

        #endregion

        #region changes

        public TEntity GetNewInstance() => DoNewInstance();

        protected virtual TEntity DoNewInstance()
        {
            EnsureCreated();
            return new TEntity { IsNew = true };
        }

        public void SaveInstanceChangesToDataSet(TEntity instance) { using (RWLock.WaitToWrite()) DoSaveInstanceChangesToDataSet(instance); }

        /// <summary>Writes the entity's bound values into its rows, adding the rows of a new entity (a deleted one has none).</summary>
        protected virtual void DoSaveInstanceChangesToDataSet(TEntity instance)
        {
            if (instance == null || instance.IsDeleted) return;
            EnsureCreated();
            DataTable main = MainTable;
            string kc = KeyColumn;
            DataRow row = null;
            if (!instance.IsNew) row = RowOf(instance, main.TableName);
            bool added = row == null;
            if (added)
            {
                row = main.NewRow();
                DataColumn kcol = main.Columns[kc];
                if (kcol != null && !kcol.AutoIncrement && row[kcol] == DBNull.Value && kcol.DataType != typeof(string))
                {
                    bool ro = kcol.ReadOnly; kcol.ReadOnly = false;
                    row[kcol] = Convert.ChangeType(-(main.Rows.Count + 1), kcol.DataType); kcol.ReadOnly = ro;
                }
            }
            instance.SaveToRows(t => t == main.TableName ? row : null);
            if (added)
            {
                if (row[kc] == DBNull.Value || (main.Columns[kc].DataType != typeof(string) && Convert.ToDecimal(row[kc]) == 0))
                { var c = main.Columns[kc]; bool ro = c.ReadOnly; c.ReadOnly = false; row[c] = Convert.ChangeType(-(main.Rows.Count + 1), c.DataType); c.ReadOnly = ro; }
                foreach (DataColumn c in main.Columns)
                    if (row[c] == DBNull.Value && !c.AllowDBNull && c.DefaultValue == DBNull.Value) row[c] = DefaultOf(c.DataType);
                main.Rows.Add(row);
            }
            var tables = BaseBaseEntity.Bindings(instance.GetType()).Select(b => b.binding.Table).Distinct().Where(t => t != main.TableName && m_DS.Tables.Contains(t));
            foreach (string t in tables)
            {
                DataTable child = m_DS.Tables[t];
                var (pc, cc) = m_DSHlpr.Link(child, kc);
                if (pc == null) continue;
                DataRow cr = RowsOf(row)(t);
                bool cadd = cr == null;
                if (cadd) { cr = child.NewRow(); }
                instance.SaveToRows(x => x == t ? cr : null);
                if (!Equals(cr[cc], row[pc])) { bool ro = cc.ReadOnly; cc.ReadOnly = false; cr[cc] = row[pc]; cc.ReadOnly = ro; }
                if (cadd)
                {
                    foreach (DataColumn c in child.Columns)
                        if (cr[c] == DBNull.Value && !c.AllowDBNull && !c.AutoIncrement && c.DefaultValue == DBNull.Value) cr[c] = DefaultOf(c.DataType);
                    child.Rows.Add(cr);
                }
            }
            m_Instances[row[kc]] = instance;
            instance.IsNew = false;
        }

        static object DefaultOf(Type t) => t == typeof(string) ? "" : t == typeof(DateTime) ? (object)DateTime.Today : Activator.CreateInstance(t);

        public void SaveAllChangesToDB() => SaveAllChangesToDB(DataSetHelperUpdateMode.Default, false, DataSetUpdateTarget.All, EntityManagerManagerTransactionMode.Default);

        public void SaveAllChangesToDB(DataSetHelperUpdateMode updateMode, bool updateOnlyRecordsModifiedInCallingThread, DataSetUpdateTarget updateTarget, EntityManagerManagerTransactionMode transactionMode)
        {
            using (RWLock.WaitToWrite()) DoSaveAllChangesToDB(updateMode, updateOnlyRecordsModifiedInCallingThread, updateTarget, transactionMode);
        }

        /// <summary>Writes the DataSet's inserted, changed and deleted rows to the database, in a
        /// transaction of its own unless one is current.</summary>
        protected virtual void DoSaveAllChangesToDB(DataSetHelperUpdateMode updateMode, bool updateOnlyRecordsModifiedInCallingThread, DataSetUpdateTarget updateTarget, EntityManagerManagerTransactionMode transactionMode)
        {
            EnsureCreated();
            bool own = Database.Instance.CurrentTransaction == null;
            if (own) Database.Instance.BeginNewTransaction();
            try
            {
                // entities are keyed by the row key, which an insert may change
                var byRow = m_Instances.ToDictionary(kv => FindRow(kv.Key), kv => kv.Value);
                m_DSHlpr.Update(KeyColumn);
                m_Instances.Clear();
                foreach (var kv in byRow) if (kv.Key != null && kv.Key.RowState != DataRowState.Detached) m_Instances[kv.Key[KeyColumn]] = kv.Value;
                if (own) Database.Instance.CommitTransaction();
            }
            catch
            {
                if (own) Database.Instance.RollbackTransaction();
                throw;
            }
            foreach (var kv in m_Instances) kv.Value.LoadFromRows(RowsOf(FindRow(kv.Key)));
        }

        public void DeleteInstance(TKey pkValue) { using (RWLock.WaitToWrite()) DoDeleteInstance(pkValue); }

        /// <summary>Marks the entity's rows (children first) as deleted in the DataSet.</summary>
        protected virtual void DoDeleteInstance(TKey pkValue)
        {
            DataRow row = FindRow(pkValue) ?? (GetInstance(pkValue) != null ? FindRow(pkValue) : null);
            if (row == null) return;
            object key = row[KeyColumn];
            foreach (DataTable t in m_DSHlpr.ChildTables().ToList())
                foreach (DataRow cr in m_DSHlpr.ChildRows(row, t, KeyColumn).ToList()) cr.Delete();
            if (m_Instances.TryGetValue(key, out TEntity e)) { e.IsDeleted = true; m_Instances.Remove(key); }
            row.Delete();
        }

        #endregion

        /// <summary>Walks rows of the manager, handing out their entities.</summary>
        /// <summary>Walks the rows; before the first MoveNext it stands on the first row.</summary>
        public class Accessor : IEnumerable<TEntity>, IEnumerator<TEntity>
        {
            internal BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor> m_Manager;
            internal List<DataRow> m_Rows = new List<DataRow>();
            int m_Index = -1;

            public int Count => m_Rows.Count;
            public DataRow CurrRow => m_Index < 0 ? m_Rows.FirstOrDefault() : (m_Index < m_Rows.Count ? m_Rows[m_Index] : null);
            public TEntity Current => CurrRow == null ? null : m_Manager.EntityOf(CurrRow);
            object IEnumerator.Current => Current;
            public void Reset() => m_Index = -1;
            public bool MoveNext() { if (m_Index + 1 >= m_Rows.Count) { m_Index = m_Rows.Count; return false; } m_Index++; return true; }
            public void Dispose() { }

            /// <summary>The row of a child table (named by its relation, or as PARENT_CHILD) of the current row.</summary>
            public DataRow GetCurrChildRow(string relationName)
            {
                DataRow row = CurrRow;
                if (row == null) return null;
                DataSet ds = row.Table.DataSet;
                if (ds.Relations.Contains(relationName))
                    return row.GetChildRows(relationName).FirstOrDefault();
                string table = relationName.StartsWith(row.Table.TableName + "_") ? relationName.Substring(row.Table.TableName.Length + 1) : relationName;
                return m_Manager.RowsOf(row)(table);
            }

            public IEnumerator<TEntity> GetEnumerator() { foreach (DataRow r in m_Rows.ToList()) yield return m_Manager.EntityOf(r); }
            IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        }
    }

    public abstract class BaseEntityManager<TEntity, TDataSet, TKey, TFilter, TAccessor> : BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor>
        where TEntity : BaseBaseEntity, new()
        where TDataSet : DataSet, new()
        where TFilter : BaseFilter, new()
        where TAccessor : BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor>.Accessor, new()
    {
    }

    public abstract class BaseEntityManagerWithDefAccessor<TEntity, TDataSet, TKey, TFilter>
        : BaseEntityManager<TEntity, TDataSet, TKey, TFilter, BaseEntityManagerWithDefAccessor<TEntity, TDataSet, TKey, TFilter>.AnAccessor>
        where TEntity : BaseBaseEntity, new()
        where TDataSet : DataSet, new()
        where TFilter : BaseFilter, new()
    {
        /// <summary>A reference list is read whole at its first search when nothing has loaded it before.</summary>
        public override AnAccessor SearchLoaded(TFilter filter)
        {
            if (!IsLoaded) Load();
            return base.SearchLoaded(filter);
        }

        public class AnAccessor : Accessor { }
    }
}

namespace Raldevio.Universe.Kernel.Entities
{
    /// <summary>Lookup of an entity by key, whatever the manager's DataSet and filter.</summary>
    public interface IEntityLookup
    {
        object FindInstance(object key);
    }
}
