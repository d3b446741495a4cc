// Stand-in for the ADODB COM library (Microsoft ActiveX Data Objects): a small working replacement
// with the members that parts 001, 003 and 004 call, handing the work on to MySqlConnector against
// MariaDB. Recordsets are read fully into memory (client cursor); "?" markers bind positionally.
using System;
using System.Collections.Generic;
using System.Data;
using System.Runtime.InteropServices;
using MySqlConnector;

namespace ADODB
{
    /// <summary>
    /// Gives ADO-style Connection, Command, Parameter and Recordset objects that run their SQL
    /// through MySqlConnector. Connection.Open holds a live MySqlConnection, and a transaction from
    /// BeginTrans is attached to every later command on that connection. Connection.Execute and
    /// Command.Execute both go through Ado.Run. Ado.Run binds the parameters, copies the first
    /// row-returning result into a memory-held Recordset, and writes output parameter values back
    /// afterwards. Field.Value reads and writes the row at the recordset's position. Ado.Wrap turns
    /// MySqlException into COMException.
    /// </summary>
    public enum CursorLocationEnum { adUseClient = 3, adUseClientBatch = 3 }

    public enum IsolationLevelEnum { adXactBrowse = 256, adXactReadUncommitted = 256, adXactReadCommitted = 4096 }

    public enum ExecuteOptionEnum { adExecuteUnknown = -1, adExecuteNoRecords = 128 }

    /// <summary>The name the code gives to ExecuteOptionEnum in ImplAPRUN.RunApSeries.vb.</summary>
    public enum CommandExecuteOptionEnum { adExecuteNoRecords = ExecuteOptionEnum.adExecuteNoRecords }

    public enum CommandTypeEnum { adCmdUnspecified = -1, adCmdText = 1, adCmdStoredProc = 4, adCmdUnknown = 8 }

    public enum ConnectOptionEnum { adConnectUnspecified = -1 }

    public enum CursorTypeEnum { adOpenStatic = 3 }

    public enum FieldAttributeEnum { adFldUnspecified = -1 }

    public enum ParameterDirectionEnum { adParamInput = 1, adParamOutput = 2 }

    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    public enum DataTypeEnum
    {
        adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adBSTR = 8, adBoolean = 11,
        adVariant = 12, adTinyInt = 16, adUnsignedTinyInt = 17, adUnsignedSmallInt = 18, adUnsignedInt = 19,
        adBigInt = 20, adUnsignedBigInt = 21, adBinary = 128, adChar = 129, adWChar = 130,
        adNumeric = 131, adDBTime = 134, adDBTimeStamp = 135, adVarChar = 200, adLongVarChar = 201,
        adVarWChar = 202, adVarBinary = 204,
    }

    public class Connection
    {
        internal MySqlConnection Cn;
        internal MySqlTransaction Tx;

        public CursorLocationEnum CursorLocation { get; set; }
        public IsolationLevelEnum IsolationLevel { get; set; } = IsolationLevelEnum.adXactReadCommitted;
        public int State => Cn != null && Cn.State == ConnectionState.Open ? 1 : 0;
        public string DefaultDatabase => Cn?.Database;

        /// <summary>ConnectionString is a MySqlConnector connection string.</summary>
        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            var b = new MySqlConnectionStringBuilder(ConnectionString) { AllowUserVariables = true, GuidFormat = MySqlGuidFormat.None };
            if (!string.IsNullOrEmpty(UserID)) b.UserID = UserID;
            if (!string.IsNullOrEmpty(Password)) b.Password = Password;
            var cn = new MySqlConnection(b.ConnectionString);
            Ado.Wrap(() => cn.Open());
            Cn = cn;
        }

        public void Close()
        {
            Tx?.Dispose();
            Tx = null;
            Cn?.Dispose();
            Cn = null;
        }

        /// <summary>Starts a transaction at IsolationLevel and returns its level (1).</summary>
        public int BeginTrans()
        {
            var l = IsolationLevel == IsolationLevelEnum.adXactReadUncommitted ? System.Data.IsolationLevel.ReadUncommitted : System.Data.IsolationLevel.ReadCommitted;
            Ado.Wrap(() => Tx = Ado.Open(this).BeginTransaction(l));
            return 1;
        }

        public void CommitTrans() => EndTrans(true);

        public void RollbackTrans() => EndTrans(false);

        void EndTrans(bool commit)
        {
            if (Tx == null) throw new COMException("No transaction is active.", Ado.E_FAIL);
            var tx = Tx;
            Tx = null;
            Ado.Wrap(() => { if (commit) tx.Commit(); else tx.Rollback(); });
            tx.Dispose();
        }

        /// <summary>
        /// Connection.Execute runs CommandText as text with a fixed 30-second timeout and reads
        /// only the adExecuteNoRecords bit of Options. In ADO, the command-type bits of Options
        /// also decide how CommandText is evaluated.
        /// </summary>
        public Recordset Execute(string CommandText, [Optional] out object RecordsAffected, int Options = -1)
            => Ado.Run(this, CommandText, null, CommandTypeEnum.adCmdText, 30, Options, out RecordsAffected);
    }

    public class ConnectionClass : Connection { }

    public class Command
    {
        public Connection ActiveConnection { get; set; }
        public string CommandText { get; set; } = "";
        public CommandTypeEnum CommandType { get; set; } = CommandTypeEnum.adCmdUnknown;
        public int CommandTimeout { get; set; } = 30;
        /// <summary>
        /// Prepared is stored but never read, so no statement is prepared, unlike ADO.
        /// </summary>
        public bool Prepared { get; set; }
        public Parameters Parameters { get; } = new Parameters();

        /// <summary>Type and Size are not used: a value binds as its own type.</summary>
        public Parameter CreateParameter(string Name, DataTypeEnum Type, ParameterDirectionEnum Direction, int Size = 0, object Value = null)
            => new Parameter { Name = Name ?? "", Direction = Direction, Value = Value };

        /// <summary>Options: ExecuteOptionEnum.adExecuteNoRecords returns Nothing; Parameters is not used.</summary>
        public Recordset Execute([Optional] out object RecordsAffected, [Optional] object Parameters, int Options = -1)
            => Ado.Run(ActiveConnection, CommandText, this.Parameters, CommandType, CommandTimeout, Options, out RecordsAffected);
    }

    public class CommandClass : Command { }

    public class Parameter
    {
        internal string Name;
        internal ParameterDirectionEnum Direction;
        public object Value { get; set; }
    }

    public class Parameters
    {
        internal readonly List<Parameter> List = new List<Parameter>();

        public int Count => List.Count;
        public Parameter this[object Index] => List[Find(Index)];
        public void Append(Parameter Object) => List.Add(Object);
        public void Delete(object Index) => List.RemoveAt(Find(Index));

        int Find(object index)
        {
            int i = index is string s ? List.FindIndex(p => string.Equals(p.Name, s, StringComparison.OrdinalIgnoreCase)) : Convert.ToInt32(index);
            if (i < 0 || i >= List.Count) throw Ado.NotFound();
            return i;
        }
    }

    public class Field
    {
        readonly Recordset rs;
        readonly int ordinal;
        internal Field(Recordset rs, int ordinal, string name, DataTypeEnum type) { this.rs = rs; this.ordinal = ordinal; Name = name; Type = type; }

        public string Name { get; }
        public DataTypeEnum Type { get; }
        /// <summary>The current row's value; DBNull.Value for NULL.</summary>
        public object Value
        {
            get => rs.Current()[ordinal];
            set => rs.Current()[ordinal] = value ?? DBNull.Value;
        }
    }

    public class Fields
    {
        readonly Recordset rs;
        internal readonly List<Field> List = new List<Field>();
        internal Fields(Recordset rs) { this.rs = rs; }

        public int Count => List.Count;

        public Field this[object Index]
        {
            get
            {
                int i = Index is string s ? List.FindIndex(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) : Convert.ToInt32(Index);
                if (i < 0 || i >= List.Count) throw Ado.NotFound();
                return List[i];
            }
        }

        /// <summary>Adds a column to a closed recordset that is then opened with no source.</summary>
        public void Append(string Name, DataTypeEnum Type, int DefinedSize = 0, FieldAttributeEnum Attrib = FieldAttributeEnum.adFldUnspecified)
        {
            if (rs.State == (int)ObjectStateEnum.adStateOpen) throw new COMException("Operation is not allowed when the object is open.", Ado.E_FAIL);
            List.Add(new Field(rs, List.Count, Name, Type));
        }
    }

    /// <summary>A client-side, static recordset held in memory.</summary>
    public class Recordset
    {
        internal readonly List<object[]> Rows = new List<object[]>();
        int pos;
        bool open;

        public Recordset() { Fields = new Fields(this); }

        public Fields Fields { get; }
        public Field this[object Index] => Fields[Index];
        /// <summary>
        /// CursorType and CursorLocation are stored but never read. Every recordset here is static
        /// and held in memory, whereas ADO picks its cursor from these values.
        /// </summary>
        public CursorTypeEnum CursorType { get; set; }
        public CursorLocationEnum CursorLocation { get; set; }
        public int State => open ? 1 : 0;
        public bool EOF => Check().pos >= Rows.Count;
        public int RecordCount => Check().Rows.Count;

        internal static Recordset Read(MySqlDataReader r)
        {
            var rs = new Recordset { open = true };
            for (int i = 0; i < r.FieldCount; i++)
                rs.Fields.List.Add(new Field(rs, i, r.GetName(i), Ado.TypeOf(r.GetFieldType(i), r.GetDataTypeName(i))));
            while (r.Read())
            {
                var row = new object[r.FieldCount];
                r.GetValues(row);
                rs.Rows.Add(row);
            }
            return rs;
        }

        internal object[] Current()
        {
            if (Check().pos >= Rows.Count) throw Ado.NoRecord();
            return Rows[pos];
        }

        Recordset Check()
        {
            if (!open) throw new COMException("Operation is not allowed when the object is closed.", Ado.E_FAIL);
            return this;
        }

        /// <summary>Opens a recordset with no source, made of the appended fields.</summary>
        public void Open()
        {
            if (open) throw new COMException("Operation is not allowed when the object is open.", Ado.E_FAIL);
            open = true;
            pos = 0;
        }

        /// <summary>
        /// Close on a recordset that is already closed succeeds here, whereas ADO raises an error.
        /// </summary>
        public void Close() { open = false; Rows.Clear(); pos = 0; }

        public void MoveFirst() => Check().pos = 0;

        public void MoveNext()
        {
            if (Check().pos >= Rows.Count) throw Ado.NoRecord();
            pos++;
        }

        public void Move(int NumRecords, object Start = null)
        {
            // Start is ignored, so the move counts from the current row and not from a bookmark as
            // in ADO. A move past the end stops at EOF.
            int p = Check().pos + NumRecords;
            if (p < 0) throw Ado.NoRecord();
            pos = Math.Min(p, Rows.Count);
        }

        /// <summary>Rows from the current one (all when Rows is -1) as an array [field, row]; moves past them.</summary>
        public object GetRows(int Rows = -1, object Start = null, object Fields = null)
        {
            // Start and Fields are ignored. ADO begins at the bookmark given in Start and returns
            // only the named fields; this stub always returns every column from the current row.
            if (Check().pos >= this.Rows.Count) throw Ado.NoRecord();
            int n = Rows < 0 ? this.Rows.Count - pos : Math.Min(Rows, this.Rows.Count - pos);
            var a = new object[this.Fields.Count, n];
            for (int r = 0; r < n; r++, pos++)
                for (int f = 0; f < a.GetLength(0); f++) a[f, r] = this.Rows[pos][f];
            return a;
        }

        public void AddNew()
        {
            var row = new object[Fields.Count];
            for (int i = 0; i < row.Length; i++) row[i] = DBNull.Value;
            Check().Rows.Add(row);
            pos = Rows.Count - 1;
        }

        /// <summary>Rows of an in-memory recordset are kept as they are set.</summary>
        public void Update() => Check();
    }

    static class Ado
    {
        internal const int E_FAIL = unchecked((int)0x80004005);
        const int TimeoutOrDeadlock = unchecked((int)0x80040E31);

        internal static Exception NoRecord() => new COMException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", unchecked((int)0x800A0BCD));
        internal static Exception NotFound() => new COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", unchecked((int)0x800A0CC1));

        /// <summary>Runs a MySqlConnector call; a server error surfaces as a COMException carrying the server's text.</summary>
        internal static void Wrap(Action a)
        {
            try { a(); }
            catch (MySqlException e)
            {
                bool busy = e.ErrorCode == MySqlErrorCode.LockDeadlock || e.ErrorCode == MySqlErrorCode.LockWaitTimeout || e.ErrorCode == MySqlErrorCode.CommandTimeoutExpired;
                throw new COMException(e.Message, busy ? TimeoutOrDeadlock : E_FAIL);
            }
        }

        internal static MySqlConnection Open(Connection c)
        {
            if (c?.Cn == null) throw new COMException("The connection cannot be used to perform this operation. It is either closed or invalid in this context.", unchecked((int)0x800A0E7D));
            return c.Cn;
        }

        internal static Recordset Run(Connection c, string sql, Parameters ps, CommandTypeEnum type, int timeout, int options, out object affected)
        {
            Recordset rs = null;
            int n = -1;
            var cmd = new MySqlCommand(sql, Open(c), c.Tx) { CommandTimeout = timeout };
            if (type == CommandTypeEnum.adCmdStoredProc) cmd.CommandType = System.Data.CommandType.StoredProcedure;
            var bound = new List<KeyValuePair<Parameter, MySqlParameter>>();
            foreach (var p in ps?.List ?? new List<Parameter>())
            {
                var mp = new MySqlParameter { Value = p.Value ?? DBNull.Value, Direction = p.Direction == ParameterDirectionEnum.adParamOutput ? ParameterDirection.Output : ParameterDirection.Input };
                // "?" markers bind by position; a stored procedure binds by its parameters' names.
                if (cmd.CommandType == System.Data.CommandType.StoredProcedure) mp.ParameterName = p.Name;
                cmd.Parameters.Add(mp);
                bound.Add(new KeyValuePair<Parameter, MySqlParameter>(p, mp));
            }
            Wrap(() =>
            {
                using (cmd)
                using (var r = cmd.ExecuteReader())
                {
                    // Only the first result set that has columns is kept, and later ones are
                    // skipped. In ADO they stay reachable through NextRecordset.
                    do { if (rs == null && r.FieldCount > 0) rs = Recordset.Read(r); } while (r.NextResult());
                    n = r.RecordsAffected;
                }
            });
            foreach (var kv in bound)
                if (kv.Value.Direction != ParameterDirection.Input) kv.Key.Value = kv.Value.Value;
            affected = n;
            if (options != -1 && (options & (int)ExecuteOptionEnum.adExecuteNoRecords) != 0) return null;
            return rs ?? new Recordset();
        }

        internal static DataTypeEnum TypeOf(Type t, string db)
        {
            if (t == typeof(string)) return (db ?? "").StartsWith("CHAR") ? DataTypeEnum.adWChar : DataTypeEnum.adVarWChar;
            if (t == typeof(DateTime)) return DataTypeEnum.adDBTimeStamp;
            if (t == typeof(TimeSpan)) return DataTypeEnum.adDBTime;
            if (t == typeof(bool)) return DataTypeEnum.adBoolean;
            if (t == typeof(sbyte)) return DataTypeEnum.adTinyInt;
            if (t == typeof(byte)) return DataTypeEnum.adUnsignedTinyInt;
            if (t == typeof(short)) return DataTypeEnum.adSmallInt;
            if (t == typeof(ushort)) return DataTypeEnum.adUnsignedSmallInt;
            if (t == typeof(int)) return DataTypeEnum.adInteger;
            if (t == typeof(uint)) return DataTypeEnum.adUnsignedInt;
            if (t == typeof(long)) return DataTypeEnum.adBigInt;
            if (t == typeof(ulong)) return DataTypeEnum.adUnsignedBigInt;
            if (t == typeof(float)) return DataTypeEnum.adSingle;
            if (t == typeof(double)) return DataTypeEnum.adDouble;
            if (t == typeof(decimal)) return DataTypeEnum.adNumeric;
            if (t == typeof(byte[])) return DataTypeEnum.adVarBinary;
            return DataTypeEnum.adVariant;
        }
    }
}
