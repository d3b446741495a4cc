// Stand-in for the maker's trigger and procedure script generators of Sage.Eb.Sync.Data (SqlServer,
// Oracle), used by ImplAPRUN.SyncData/.MigrData/.UpgradeData to write the synchronisation triggers and the migration and
// upgrade procedures between the SYS and UNI schemas. Written from the callers: the mapping
// recordset has the columns NAME, CHILDOF, FORMULITE, WINSERTED, ELM_INSERTED_IDTAB, ELM_INSERTED,
// ELM_INSERTED_NAT, ELM_INSERTED_LNG, ELM_TO_INSERT, ELM_TO_INSERT_LNG, ELM_TO_INSERT_PK,
// ELM_TO_INSERT_CANINSERT, ELMRULES (one row per target column); the two hex values mark which
// direction a change comes from, so a trigger ignores the changes the other direction made.
// An XML map node's text is written as is, with $(SCHEMA) and $(HOLDING) replaced.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.XPath;
using ADODB;

namespace Sage.Eb.Sync.Data
{
    /// <summary>The script text shared by both engines; the engines differ in the syntax hooks.</summary>
    public abstract class SyncScript
    {
        protected sealed class Column { public string Table, Source, Target, Rule; public bool Key, Insert; }

        /// <summary>The mapping rows from the recordset's current position (then rewound by the caller), by target table.</summary>
        protected static List<IGrouping<string, Column>> Map(Recordset rs)
        {
            var cols = new List<Column>();
            while (!rs.EOF)
            {
                string S(int i) => rs.Fields[i].Value is DBNull || rs.Fields[i].Value == null ? "" : rs.Fields[i].Value.ToString().Trim();
                cols.Add(new Column { Table = S(0), Source = S(5), Target = S(8), Rule = S(12), Key = S(10) == "1", Insert = S(11) != "0" });
                rs.MoveNext();
            }
            return cols.Where(c => c.Target.Length > 0).GroupBy(c => c.Table).ToList();
        }

        protected static string Expr(Column c, string row) =>
            c.Rule.Length > 0 ? c.Rule : c.Source.Length > 0 ? row + c.Source : "NULL";

        protected static void WriteNode(string xpath, XPathNavigator nav, StreamWriter sw, string schema, string holding) =>
            sw.WriteLine((nav.SelectSingleNode(xpath)?.Value ?? "").Replace("$(SCHEMA)", schema).Replace("$(HOLDING)", holding));

        protected abstract string NewRow { get; }
        protected abstract string OldRow { get; }
        protected abstract string End { get; }

        public abstract void TriggerHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strOwnMark, string p_strOtherMark, string p_strAlias);
        public abstract void TriggerFooter(StreamWriter p_sw);
        public abstract void ProcHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strMark, string p_strAlias);
        public abstract void ProcFooter(StreamWriter p_sw, string p_strAlias, string p_strGrantUser);
        public abstract void TriggerBodyDelete(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strSchema);

        /// <summary>Copies the inserted row into each target table of the mapping.</summary>
        public void TriggerBodyInsert(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strSchema)
        {
            foreach (var t in Map(p_rs))
            {
                var cols = t.Where(c => c.Insert).ToList();
                p_sw.WriteLine(InsertRow(p_strSchema + "." + t.Key, cols.Select(c => c.Target), cols.Select(c => Expr(c, NewRow))));
            }
        }

        protected abstract string InsertRow(string target, IEnumerable<string> cols, IEnumerable<string> values);

        /// <summary>Copies the rows of source table p_strTable into the target tables of the mapping.</summary>
        public void ProcBodyMigr(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strTargetSchema, string p_strSourceSchema) =>
            Copy(p_strTable, p_rs, p_sw, p_strTargetSchema, p_strSourceSchema, false);

        /// <summary>Like ProcBodyMigr, for the rows whose key is not yet in the target.</summary>
        public void ProcBodyUpgrade(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strTargetSchema, string p_strSourceSchema) =>
            Copy(p_strTable, p_rs, p_sw, p_strTargetSchema, p_strSourceSchema, true);

        void Copy(string table, Recordset rs, StreamWriter sw, string targetSchema, string sourceSchema, bool missingOnly)
        {
            foreach (var t in Map(rs))
            {
                var cols = t.Where(c => c.Insert).ToList();
                string target = targetSchema + "." + t.Key;
                string where = missingOnly && t.Any(c => c.Key && c.Source.Length > 0)
                    ? " WHERE NOT EXISTS (SELECT 1 FROM " + target + " T WHERE " +
                      string.Join(" AND ", t.Where(c => c.Key && c.Source.Length > 0).Select(c => "T." + c.Target + " = S." + c.Source)) + ")"
                    : "";
                sw.WriteLine("INSERT INTO " + target + " (" + string.Join(",", cols.Select(c => c.Target)) + ") SELECT " +
                             string.Join(",", cols.Select(c => Expr(c, "S."))) + " FROM " + sourceSchema + "." + table + " S" + where + End);
            }
        }

        public void ProcHeaderUpgrade(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strMark, string p_strAlias) =>
            ProcHeader(p_strTable, p_strEvent, p_sw, p_strMark, "UPG_" + p_strAlias);

        public void ProcFooterUpgrade(StreamWriter p_sw, string p_strAlias, string p_strGrantUser) => ProcFooter(p_sw, "UPG_" + p_strAlias, p_strGrantUser);

        protected static string KeyMatch(IEnumerable<Column> cols, string target, string row) =>
            string.Join(" AND ", cols.Where(c => c.Key && c.Source.Length > 0).Select(c => target + "." + c.Target + " = " + row + c.Source));

        /// <summary>The procedure of a migration alias: MIGR_alias, or the alias itself when ProcHeaderUpgrade made it UPG_alias.</summary>
        protected static string ProcName(string alias) => alias.StartsWith("UPG_", StringComparison.Ordinal) ? alias : "MIGR_" + alias;
    }

    /// <summary>Transact-SQL scripts, batches separated by GO.</summary>
    public class SqlServer : SyncScript
    {
        protected override string NewRow => "inserted.";
        protected override string OldRow => "deleted.";
        protected override string End => "";

        public override void TriggerHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strOwnMark, string p_strOtherMark, string p_strAlias)
        {
            p_sw.WriteLine("CREATE TRIGGER TRG_" + p_strAlias + "_" + p_strEvent + " ON " + p_strTable + " AFTER " + p_strEvent + " AS");
            p_sw.WriteLine("BEGIN");
            p_sw.WriteLine("SET NOCOUNT ON");
            p_sw.WriteLine("IF CONTEXT_INFO() = " + p_strOtherMark + " RETURN");
            p_sw.WriteLine("SET CONTEXT_INFO " + p_strOwnMark);
        }

        public override void TriggerFooter(StreamWriter p_sw)
        {
            p_sw.WriteLine("SET CONTEXT_INFO 0x0");
            p_sw.WriteLine("END");
            p_sw.WriteLine("GO");
        }

        protected override string InsertRow(string target, IEnumerable<string> cols, IEnumerable<string> values) =>
            "INSERT INTO " + target + " (" + string.Join(",", cols) + ") SELECT " + string.Join(",", values) + " FROM inserted";

        public void TriggerBodyInsert(string p_strXPath, XPathNavigator p_nav, StreamWriter p_sw, string p_strSchema, string p_strHolding) =>
            WriteNode(p_strXPath, p_nav, p_sw, p_strSchema, p_strHolding);

        /// <summary>Updates the target rows of the updated row (matched on the key columns).</summary>
        public void TriggerBodyUpdate(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strSchema)
        {
            foreach (var t in Map(p_rs))
            {
                string target = p_strSchema + "." + t.Key;
                p_sw.WriteLine("UPDATE " + target + " SET " + string.Join(",", t.Where(c => !c.Key).Select(c => c.Target + " = " + Expr(c, NewRow))) +
                               " FROM " + target + ", inserted WHERE " + KeyMatch(t, target, NewRow));
            }
        }

        public void TriggerBodyUpdate(string p_strXPath, XPathNavigator p_nav, StreamWriter p_sw, string p_strSchema, string p_strHolding) =>
            WriteNode(p_strXPath, p_nav, p_sw, p_strSchema, p_strHolding);

        /// <summary>Deletes the target rows of the deleted row (matched on the key columns).</summary>
        public override void TriggerBodyDelete(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strSchema)
        {
            foreach (var t in Map(p_rs))
            {
                string target = p_strSchema + "." + t.Key;
                p_sw.WriteLine("DELETE FROM " + target + " WHERE EXISTS (SELECT 1 FROM deleted WHERE " + KeyMatch(t, target, OldRow) + ")");
            }
        }

        public void TriggerBodyDelete(string p_strXPath, XPathNavigator p_nav, StreamWriter p_sw, string p_strSchema, string p_strHolding) =>
            WriteNode(p_strXPath, p_nav, p_sw, p_strSchema, p_strHolding);

        public override void ProcHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strMark, string p_strAlias)
        {
            p_sw.WriteLine("CREATE PROCEDURE " + ProcName(p_strAlias) + " AS");
            p_sw.WriteLine("BEGIN");
            p_sw.WriteLine("SET NOCOUNT ON");
            p_sw.WriteLine("SET CONTEXT_INFO " + p_strMark);
        }

        public void ProcBodyMigr(string p_strXPath, XPathNavigator p_nav, StreamWriter p_sw, string p_strSchema, string p_strHolding) =>
            WriteNode(p_strXPath, p_nav, p_sw, p_strSchema, p_strHolding);

        public override void ProcFooter(StreamWriter p_sw, string p_strAlias, string p_strGrantUser)
        {
            p_sw.WriteLine("SET CONTEXT_INFO 0x0");
            p_sw.WriteLine("END");
            p_sw.WriteLine("GO");
            if (!string.IsNullOrEmpty(p_strGrantUser))
            {
                p_sw.WriteLine("GRANT EXECUTE ON " + ProcName(p_strAlias) + " TO " + p_strGrantUser);
                p_sw.WriteLine("GO");
            }
        }
    }

    /// <summary>PL/SQL scripts, blocks ended by a "/" line; row triggers read :NEW and :OLD.</summary>
    public class Oracle : SyncScript
    {
        protected override string NewRow => ":NEW.";
        protected override string OldRow => ":OLD.";
        protected override string End => ";";

        public override void TriggerHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strOwnMark, string p_strOtherMark, string p_strAlias)
        {
            p_sw.WriteLine("CREATE OR REPLACE TRIGGER TRG_" + p_strAlias + "_" + p_strEvent + " AFTER " + p_strEvent + " ON " + p_strTable + " FOR EACH ROW");
            p_sw.WriteLine("BEGIN");
            p_sw.WriteLine("IF SYS_CONTEXT('USERENV','CLIENT_INFO') = '" + p_strOtherMark + "' THEN RETURN; END IF;");
            p_sw.WriteLine("DBMS_APPLICATION_INFO.SET_CLIENT_INFO('" + p_strOwnMark + "');");
        }

        public override void TriggerFooter(StreamWriter p_sw)
        {
            p_sw.WriteLine("DBMS_APPLICATION_INFO.SET_CLIENT_INFO(NULL);");
            p_sw.WriteLine("END;");
            p_sw.WriteLine("/");
        }

        protected override string InsertRow(string target, IEnumerable<string> cols, IEnumerable<string> values) =>
            "INSERT INTO " + target + " (" + string.Join(",", cols) + ") VALUES (" + string.Join(",", values) + ");";

        public override void TriggerBodyDelete(string p_strTable, Recordset p_rs, StreamWriter p_sw, string p_strSchema)
        {
            foreach (var t in Map(p_rs))
                p_sw.WriteLine("DELETE FROM " + p_strSchema + "." + t.Key + " WHERE " + KeyMatch(t, p_strSchema + "." + t.Key, OldRow) + ";");
        }

        public override void ProcHeader(string p_strTable, string p_strEvent, StreamWriter p_sw, string p_strMark, string p_strAlias)
        {
            p_sw.WriteLine("CREATE OR REPLACE PROCEDURE " + ProcName(p_strAlias) + " AS");
            p_sw.WriteLine("BEGIN");
            p_sw.WriteLine("DBMS_APPLICATION_INFO.SET_CLIENT_INFO('" + p_strMark + "');");
        }

        public override void ProcFooter(StreamWriter p_sw, string p_strAlias, string p_strGrantUser)
        {
            p_sw.WriteLine("DBMS_APPLICATION_INFO.SET_CLIENT_INFO(NULL);");
            p_sw.WriteLine("END;");
            p_sw.WriteLine("/");
            if (!string.IsNullOrEmpty(p_strGrantUser)) p_sw.WriteLine("GRANT EXECUTE ON " + ProcName(p_strAlias) + " TO " + p_strGrantUser + ";");
        }
    }
}
