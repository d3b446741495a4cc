// Stand-in for COMMONPAY.TOOLS, the maker's shared helper class that PAYMENT.BASE, PAYMENT.TOOLS and
// the ADMIN/MANDATE components inherit (the real library can't be had). Only the members that
// 001_PAYMENT, 003_MANDATE and 004_ADMIN call, each written from its call sites:
// - SQL helpers run on the ADODB Command or Recordset they are handed (so inside the caller's
//   transaction) with values as "?" parameters; the Command's text and parameters are restored after.
//   SQL text they return is ANSI with ODBC escapes, which SQL Server, Oracle and MariaDB all read;
//   LimiteRow writes the paging clause of the engine Dsn_FiType names (3: MariaDB's LIMIT/OFFSET).
// - GetValueProfilEx reads table PROFILE_VALUE of the application database (db/05_payapp.sql).
// - Selection lists (NB_REF, NB_REF_RMV) are '&'-separated "name=value" items after a leading item;
//   NB_REF_RQ is the Base64 text of the SQL the list page sent.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using ADODB;

namespace COMMONPAY
{
    public partial class TOOLS
    {
        /// <summary>Locale ids compared with GetThreadLocale (ImplORDERPAY.TranslatOpToVir.vb).</summary>
        public enum CLocaleId { CEnglish_United_States = 1033 }

        /// <summary>A selection above this many items is handed to an asynchronous job by goAsyncMode.</summary>
        const int AsyncThreshold = 1000;

        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        readonly Dictionary<string, Dictionary<string, string>> m_profiles = new Dictionary<string, Dictionary<string, string>>();

        #region Database helpers

        /// <summary>Runs sql on the caller's Command with values bound to its "?" markers, then restores the Command (text and parameters).</summary>
        static Recordset Run(Command cmd, string sql, bool noRecords, params object[] values)
        {
            string text = cmd.CommandText;
            var saved = new List<Parameter>();
            while (cmd.Parameters.Count > 0) { saved.Add(cmd.Parameters[0]); cmd.Parameters.Delete(0); }
            try
            {
                foreach (object v in values)
                    cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVariant, ParameterDirectionEnum.adParamInput, 0, v ?? DBNull.Value));
                cmd.CommandText = sql;
                return cmd.Execute(out _, Type.Missing, noRecords ? (int)ExecuteOptionEnum.adExecuteNoRecords : -1);
            }
            finally
            {
                while (cmd.Parameters.Count > 0) cmd.Parameters.Delete(0);
                foreach (Parameter p in saved) cmd.Parameters.Append(p);
                cmd.CommandText = text;
            }
        }

        /// <summary>Rows of a query as lists of values (the recordset is closed).</summary>
        static List<object[]> Rows(Command cmd, string sql, params object[] values)
        {
            var rows = new List<object[]>();
            Recordset rs = Run(cmd, sql, false, values);
            while (!rs.EOF)
            {
                var row = new object[rs.Fields.Count];
                for (int i = 0; i < row.Length; i++) row[i] = rs.Fields[i].Value;
                rows.Add(row);
                rs.MoveNext();
            }
            rs.Close();
            return rows;
        }

        /// <summary>Runs work on a Command over a connection opened on a connection string, as the COM facade passes a DSN.</summary>
        static T WithDsn<T>(string dsn, Func<Command, T> work)
        {
            var cn = new Connection();
            cn.Open(dsn);
            try { return work(new Command { ActiveConnection = cn }); }
            finally { cn.Close(); }
        }

        static T WithCommandOrDsn<T>(object cmdOrDsn, string dsn, Func<Command, T> work) =>
            cmdOrDsn is Command c ? work(c) : WithDsn(cmdOrDsn as string ?? dsn, work);

        static string Text(object v) => v == null || v is DBNull ? "" : Convert.ToString(v, Inv);

        static string Sql(string s) => "'" + (s ?? "").Replace("'", "''") + "'";

        static string Identifier(string name)
        {
            if (!Regex.IsMatch(name ?? "", @"^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$"))
                throw new ArgumentException("Invalid table or column name: " + name);
            return name;
        }

        static string Cdata(string s) => "<![CDATA[" + (s ?? "").Replace("]]>", "]]]]><![CDATA[>") + "]]>";

        #endregion

        #region Profiles (application database)

        /// <summary>
        /// The value of key in profile for service, from PROFILE_VALUE of the application database
        /// dsnApp; p_objDefault when the key is not set (or no application database is given).
        /// A profile's values are read once per object.
        /// </summary>
        public object GetValueProfilEx(string p_strService, string p_strDsnApp, string p_strProfile, string p_strKey, object p_objDefault)
        {
            if (string.IsNullOrEmpty(p_strDsnApp)) return p_objDefault;
            string id = p_strDsnApp + "\n" + p_strService + "\n" + p_strProfile;
            if (!m_profiles.TryGetValue(id, out var values))
            {
                values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                foreach (object[] r in WithDsn(p_strDsnApp, c => Rows(c,
                    "SELECT KEY_NAME, KEY_VALUE FROM PROFILE_VALUE WHERE SERVICE_NAME = ? AND PROFILE_NAME = ? AND KEY_VALUE IS NOT NULL",
                    p_strService ?? "", p_strProfile ?? "")))
                    values[Text(r[0])] = Text(r[1]);
                m_profiles[id] = values;
            }
            return values.TryGetValue(p_strKey ?? "", out string v) ? v : p_objDefault;
        }

        #endregion

        #region Lists, paging and selections

        /// <summary>Runs the count SQL (NUMELMNT, rows summed) and returns the paging block of a list page (p_strOption: every caller passes "").</summary>
        public string GetPagination(string p_strCurrentPage, string p_strPageSize, string p_strSqlCount, Command p_oCmd, string p_strOption = "")
        {
            long total = 0;
            Recordset rs = Run(p_oCmd, p_strSqlCount, false);
            int f = 0;
            for (int i = 0; i < rs.Fields.Count; i++) if (string.Equals(rs.Fields[i].Name, "NUMELMNT", StringComparison.OrdinalIgnoreCase)) f = i;
            while (!rs.EOF) { total += Convert.ToInt64(rs.Fields[f].Value is DBNull ? 0 : rs.Fields[f].Value, Inv); rs.MoveNext(); }
            rs.Close();
            int size = PageSize(p_strPageSize), page = PageNumber(p_strCurrentPage);
            long pages = total == 0 ? 0 : (total + size - 1) / size;
            return "<pagination><currentpage>" + page + "</currentpage><pagesize>" + size + "</pagesize><numelmnt>" + total +
                   "</numelmnt><nbpage>" + pages + "</nbpage></pagination>";
        }

        static int PageSize(string s) => int.TryParse(s, NumberStyles.Integer, Inv, out int n) && n > 0 ? n : 20;
        static int PageNumber(string s) => int.TryParse(s, NumberStyles.Integer, Inv, out int n) && n > 0 ? n : 1;

        /// <summary>The rows of one page of p_strSql ordered by p_strOrderBy, in the paging syntax of the database type.</summary>
        public string LimiteRow(string p_strSql, string p_strPageSize, string p_strCurrentPage, string p_strOrderBy, short p_iDsnFiType)
        {
            int size = PageSize(p_strPageSize);
            long offset = (long)(PageNumber(p_strCurrentPage) - 1) * size;
            string sql = p_strSql + " ORDER BY " + p_strOrderBy;
            if (p_iDsnFiType == (short)DsnFiType.SqlServer || p_iDsnFiType == (short)DsnFiType.Oracle)
                return sql + " OFFSET " + offset + " ROWS FETCH NEXT " + size + " ROWS ONLY";
            return sql + " LIMIT " + size + " OFFSET " + offset;
        }

        /// <summary>
        /// Reads a list page's selection. "ALL" mode: p_strRq becomes the SQL of all items (decoded when
        /// still Base64) and p_sbList the quoted ids removed from it (NB_REF_RMV); otherwise p_arrRef holds
        /// the selected items of NB_REF (from index 1, "name=id"). True when the selection is larger than
        /// AsyncThreshold and must be processed by an asynchronous job (never when p_blnSync).
        /// </summary>
        public bool goAsyncMode(ref string p_strAll, ref string p_strRq, ref string p_strRmv, ref string p_strRef,
                                StringBuilder p_sbList, ref string[] p_arrRef, Command p_oCmd, string p_strTable,
                                string p_strKey, string p_strQuote = "'", bool p_blnSync = false)
        {
            p_strAll = (p_strAll ?? "").Trim();
            p_strRq = DecodeRequest(p_strRq ?? "");
            p_strRmv = p_strRmv ?? "";
            p_strRef = p_strRef ?? "";
            p_arrRef = p_strRef.Split('&');
            long count;
            if (p_strAll == "ALL")
            {
                string[] removed = p_strRmv.Split('&').Skip(1).Where(x => x.Length > 0).Select(x => x.Substring(x.IndexOf('=') + 1)).ToArray();
                foreach (string id in removed)
                {
                    if (p_sbList.Length > 0) p_sbList.Append(",");
                    p_sbList.Append(p_strQuote).Append(p_strQuote.Length > 0 ? id.Replace(p_strQuote, p_strQuote + p_strQuote) : id).Append(p_strQuote);
                }
                if (p_blnSync || p_strRq.Trim().Length == 0) return false;
                string key = Identifier(p_strKey);
                string sql = "SELECT COUNT(*) FROM " + Identifier(p_strTable) + " WHERE " + key + " IN (" + p_strRq + ")" +
                             (removed.Length > 0 ? " AND " + key + " NOT IN (" + string.Join(",", removed.Select(x => "?")) + ")" : "");
                Recordset rs = Run(p_oCmd, sql, false, removed);
                count = Convert.ToInt64(rs.Fields[0].Value, Inv);
                rs.Close();
            }
            else count = p_arrRef.Length - 1;
            return !p_blnSync && count > AsyncThreshold;
        }

        /// <summary>The text of a Base64 request; text that is not Base64 (SQL, an id list) is returned as is.</summary>
        static string DecodeRequest(string rq)
        {
            string t = rq.Trim();
            if (t.Length == 0 || t.Length % 4 != 0 || Regex.IsMatch(t, "^[0-9]+$") || !Regex.IsMatch(t, "^[A-Za-z0-9+/]+={0,2}$")) return rq;
            try { return Encoding.UTF8.GetString(Convert.FromBase64String(t)); }
            catch (FormatException) { return rq; }
        }

        /// <summary>
        /// List options of an entity from OPTVIEWLIST (financial database): p_blnDirtyRead allows
        /// uncommitted reads, p_blnOnlySearch shows the list only after a search. Both False when no row
        /// holds them. p_oCmdOrDsn is the caller's Command or a connection string.
        /// </summary>
        public void OptionViewList(string p_strService, string p_strList, string p_strEntity, object p_oCmdOrDsn,
                                   ref bool p_blnDirtyRead, ref bool p_blnOnlySearch)
        {
            List<object[]> rows = WithCommandOrDsn(p_oCmdOrDsn, null, c => Rows(c,
                "SELECT DIRTYREAD, ONLYSEARCH FROM OPTVIEWLIST WHERE SERVICE_NAME = ? AND LST = ? AND (VPNAME = ? OR VPNAME = '') ORDER BY VPNAME DESC",
                p_strService ?? "", p_strList ?? "", p_strEntity ?? ""));
            p_blnDirtyRead = rows.Count > 0 && Text(rows[0][0]) == "1";
            p_blnOnlySearch = rows.Count > 0 && Text(rows[0][1]) == "1";
        }

        /// <summary>Appends the current row's fields as &lt;name&gt;value&lt;/name&gt; (lower-case names), values in CDATA when p_blnCdata.</summary>
        public void DbDataBinding(StringBuilder p_sbXml, Recordset p_oRs, bool p_blnCdata)
        {
            for (int i = 0; i < p_oRs.Fields.Count; i++)
            {
                string name = p_oRs.Fields[i].Name.ToLowerInvariant(), value = Text(p_oRs.Fields[i].Value);
                p_sbXml.Append('<').Append(name).Append('>').Append(p_blnCdata ? Cdata(value) : XmlEncode(value)).Append("</").Append(name).Append('>');
            }
        }

        /// <summary>Copies the current row into p_hashValues (column → value as text) and p_hashTypes (column → STRING, INTEGER, DOUBLE, DATE or BOOLEAN).</summary>
        public void SetDataToHash(Hashtable p_hashValues, Hashtable p_hashTypes, Recordset p_oRs, int p_iIndex)
        {
            for (int i = 0; i < p_oRs.Fields.Count; i++)
            {
                Field f = p_oRs.Fields[i];
                object v = f.Value;
                p_hashValues[f.Name] = v is DateTime d ? d.ToString("MM/dd/yyyy HH:mm:ss", Inv) : Text(v);
                p_hashTypes[f.Name] = TypeName(f.Type);
            }
        }

        static string TypeName(DataTypeEnum t)
        {
            switch (t)
            {
                case DataTypeEnum.adSmallInt: case DataTypeEnum.adInteger: case DataTypeEnum.adTinyInt: case DataTypeEnum.adBigInt:
                case DataTypeEnum.adUnsignedTinyInt: case DataTypeEnum.adUnsignedSmallInt: case DataTypeEnum.adUnsignedInt: case DataTypeEnum.adUnsignedBigInt:
                    return "INTEGER";
                case DataTypeEnum.adSingle: case DataTypeEnum.adDouble: case DataTypeEnum.adNumeric:
                    return "DOUBLE";
                case DataTypeEnum.adDBTimeStamp:
                    return "DATE";
                case DataTypeEnum.adBoolean:
                    return "BOOLEAN";
                default:
                    return "STRING";
            }
        }

        /// <summary>Turns p_strValue into the SQL literal of its column type (STRING, INTEGER, DOUBLE, DATE, BOOLEAN); empty gives null except for text.</summary>
        public void FormatValue(ref string p_strValue, string p_strType)
        {
            string v = p_strValue ?? "";
            switch ((p_strType ?? "").Trim().ToUpperInvariant())
            {
                case "INTEGER": case "LONG": case "SHORT": case "NUMBER":
                    p_strValue = v.Trim().Length == 0 ? "null" : long.Parse(v.Trim(), NumberStyles.Integer, Inv).ToString(Inv);
                    break;
                case "DOUBLE": case "AMOUNT": case "DECIMAL": case "FLOAT":
                    p_strValue = AmountToSql(v);
                    break;
                case "DATE":
                    // A value the import already set as an SQL date ({fn now()}, {ts '...'}) stays as it is.
                    p_strValue = v.Trim().Length == 0 ? "null" : v.Trim().StartsWith("{") ? v.Trim() : ParseDate(v).ToString(@"{\t\s \'yyyy-MM-dd HH:mm:ss\'}", Inv);
                    break;
                case "BOOLEAN":
                    p_strValue = v.Trim().Length == 0 ? "null" : (v.Trim() == "1" || v.Trim().Equals("true", StringComparison.OrdinalIgnoreCase) ? "1" : "0");
                    break;
                default:
                    p_strValue = "N'" + v.Replace("'", "''") + "'";
                    break;
            }
        }

        #endregion

        #region Status, access and lists read from the financial database

        /// <summary>
        /// Adds a row to the status history table p_strTable (STATUS_VIR, ORDERPAYSTATUS...): the
        /// transaction's new status, now, the user; account, amount, currency, operation date (as the
        /// user typed it), cause and cause id when given.
        /// </summary>
        public void UpdateTableStatus(Command p_oCmd, string p_strId, string p_strStatus, string p_strUser, string p_strFullUser,
                                      string p_strAcctFrom, string p_strAmount, string p_strCurrency, string p_strOpDate,
                                      string p_strCause, string p_strTable, string p_strIdCause)
        {
            var cols = new List<string> { "IDTRSVIR", "STATUS", "STATUS_VUNAME", "STATUS_FULLVUNAME" };
            var values = new List<object> { long.Parse(p_strId.Trim(), Inv), int.Parse(p_strStatus.Trim(), Inv), p_strUser ?? "", p_strFullUser ?? "" };
            void Add(string col, string s, Func<string, object> conv) { if (!string.IsNullOrWhiteSpace(s)) { cols.Add(col); values.Add(conv(s)); } }
            Add("ACCT_FROM", p_strAcctFrom, s => s);
            Add("AMOUNT", p_strAmount, s => AmountToDbl(s));
            Add("CURRENCY_AMOUNT", p_strCurrency, s => s.Trim());
            Add("OP_DATE", p_strOpDate, s => UserDate(s));
            Add("CAUSE", p_strCause, s => s);
            Add("IDCAUSE", p_strIdCause, s => int.Parse(s.Trim(), Inv));
            Run(p_oCmd, "INSERT INTO " + Identifier(p_strTable) + " (STATUS_DATE," + string.Join(",", cols) + ") VALUES ({fn now()}," +
                string.Join(",", cols.Select(c => "?")) + ")", true, values.ToArray());
        }

        /// <summary>A date as the user typed it, day and month in the order of the current culture (as GetThreadLocale reads it), or ISO.</summary>
        static DateTime UserDate(string s)
        {
            Match m = Regex.Match(s.Trim(), @"^(\d{1,2})[/.-](\d{1,2})[/.-](\d{4})");
            if (!m.Success) return ParseDate(s).Date;
            int a = int.Parse(m.Groups[1].Value, Inv), b = int.Parse(m.Groups[2].Value, Inv), y = int.Parse(m.Groups[3].Value, Inv);
            return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.TrimStart().StartsWith("M", StringComparison.OrdinalIgnoreCase)
                ? new DateTime(y, a, b) : new DateTime(y, b, a);
        }

        /// <summary>True when a profile of the entity grants the mandate function p_strFunction (PRF, PRF_FN).</summary>
        public bool IsMdtAccess(string p_strEntity, ref Command p_oCmd, string p_strFunction)
        {
            Recordset rs = Run(p_oCmd, "SELECT COUNT(*) FROM PRF, PRF_FN WHERE PRF.IDPRF = PRF_FN.IDPRF AND PRF.VPNAME = ? AND PRF_FN.FNNAME = ?",
                false, p_strEntity ?? "", p_strFunction ?? "");
            bool ok = Convert.ToInt64(rs.Fields[0].Value, Inv) > 0;
            rs.Close();
            return ok;
        }

        /// <summary>2 when other entities are attached to the entity (ENTITE.ATTACH_ENTITY), else 1.</summary>
        public short GetEntityType(Command p_oCmd, string p_strEntity)
        {
            Recordset rs = Run(p_oCmd, "SELECT COUNT(*) FROM ENTITE WHERE ATTACH_ENTITY = ?", false, p_strEntity ?? "");
            short type = (short)(Convert.ToInt64(rs.Fields[0].Value, Inv) > 0 ? 2 : 1);
            rs.Close();
            return type;
        }

        /// <summary>The user's language id (UTILS.NUMLANG), else the LCID of the current culture.</summary>
        public int GetUsrLang(string p_strUser, Command p_oCmd)
        {
            Recordset rs = Run(p_oCmd, "SELECT NUMLANG FROM UTILS WHERE VUNAME = ?", false, p_strUser ?? "");
            int lang = rs.EOF || rs.Fields[0].Value is DBNull ? CultureInfo.CurrentCulture.LCID : Convert.ToInt32(rs.Fields[0].Value, Inv);
            rs.Close();
            return lang;
        }

        /// <summary>Appends the entity's profiles (PRF), the groups a break notification can go to.</summary>
        public void GetLstNotif(Command p_oCmd, StringBuilder p_sbXml, string p_strEntity)
        {
            p_sbXml.Append("<lstnotif>");
            foreach (object[] r in Rows(p_oCmd, "SELECT IDPRF, PROFIL FROM PRF WHERE VPNAME = ? ORDER BY PROFIL", p_strEntity ?? ""))
                p_sbXml.Append("<grp id=\"").Append(XmlEncode(Text(r[0]))).Append("\">").Append(Cdata(Text(r[1]))).Append("</grp>");
            p_sbXml.Append("</lstnotif>");
        }

        /// <summary>Appends the distribution schemas (RP_SCHEMA) of the transaction type.</summary>
        public void GetLstSchemaRp(Command p_oCmd, StringBuilder p_sbXml, string p_strEntity, string p_strDataType)
        {
            p_sbXml.Append("<lstschema>");
            foreach (object[] r in Rows(p_oCmd, "SELECT IDSCH, LIBELLE FROM RP_SCHEMA WHERE VIR_TYPE = ? ORDER BY LIBELLE", p_strDataType ?? ""))
                p_sbXml.Append("<schema id=\"").Append(XmlEncode(Text(r[0]))).Append("\">").Append(Cdata(Text(r[1]))).Append("</schema>");
            p_sbXml.Append("</lstschema>");
        }

        /// <summary>Appends the entity's payment filters (FILTERPAY) with elements (ELEMENTPAY) of type p_strType (2 transactions, 3 remittances).</summary>
        public void GetFilterPay(Command p_oCmd, StringBuilder p_sbXml, string p_strEntity, string p_strUser, string p_strDataType,
                                 string p_strIdCatList, string p_strType)
        {
            p_sbXml.Append("<lstfilter>");
            foreach (object[] r in Rows(p_oCmd, "SELECT DISTINCT FILTERPAY.IDFILTER, FILTERPAY.LIBELLE FROM FILTERPAY, ELEMENTPAY WHERE FILTERPAY.IDFILTER = ELEMENTPAY.IDFILTER" +
                         " AND FILTERPAY.VPNAME = ? AND ELEMENTPAY.TYPE = ? ORDER BY FILTERPAY.LIBELLE",
                         p_strEntity ?? "", p_strType ?? ""))
                p_sbXml.Append("<filter id=\"").Append(XmlEncode(Text(r[0]))).Append("\">").Append(Cdata(Text(r[1]))).Append("</filter>");
            p_sbXml.Append("</lstfilter>");
        }

        /// <summary>Appends the entity's export models (PATTERNEXP) of data type p_strTypeData and transaction type p_strTypeTrans.</summary>
        public void GetModelPay(Command p_oCmd, StringBuilder p_sbXml, string p_strEntity, string p_strUser, string p_strTypeData, string p_strTypeTrans)
        {
            p_sbXml.Append("<lstmodel>");
            foreach (object[] r in Rows(p_oCmd, "SELECT PID, LABEL, DEFAULTPATTERN FROM PATTERNEXP WHERE VPNAME = ? AND TYPEDATA = ? AND TYPETRANS = ? ORDER BY LABEL",
                         p_strEntity ?? "", p_strTypeData ?? "", p_strTypeTrans ?? ""))
                p_sbXml.Append("<model id=\"").Append(XmlEncode(Text(r[0]))).Append("\" default=\"").Append(XmlEncode(Text(r[2]))).Append("\">")
                       .Append(Cdata(Text(r[1]))).Append("</model>");
            p_sbXml.Append("</lstmodel>");
        }

        /// <summary>
        /// Appends " AND selection" for each element of filter p_iFilter (ELEMENTPAY); an element whose
        /// NATURE keys p_hashExceptions gets that constraint instead, with *$*EXCEPT*$* replaced by its selection.
        /// </summary>
        public void FormatRequestWithException(Command p_oCmd, int p_iFilter, StringBuilder p_sbConstraints, Hashtable p_hashExceptions)
        {
            if (p_iFilter == 0) return;
            foreach (object[] r in Rows(p_oCmd, "SELECT SELECTION, NATURE FROM ELEMENTPAY WHERE IDFILTER = ?", p_iFilter))
            {
                string nature = Text(r[1]).Trim(), selection = Text(r[0]);
                p_sbConstraints.Append(" AND ").Append(p_hashExceptions != null && p_hashExceptions.ContainsKey(nature)
                    ? p_hashExceptions[nature].ToString().Replace("*$*EXCEPT*$*", selection) : selection);
            }
        }

        /// <summary>Counterpart type of the entity (1: it is a counterpart, 2: it has one, 0: none) and the counterpart's name (ENTITE).</summary>
        public void GetCpTypeCpName(ref short p_iCpType, ref string p_strCpName, string p_strDsn, string p_strEntity)
        {
            List<object[]> rows = WithDsn(p_strDsn, c => Rows(c, "SELECT IS_CP, NAME_CP FROM ENTITE WHERE VPNAME = ?", p_strEntity ?? ""));
            bool isCp = rows.Count > 0 && Text(rows[0][0]).Trim() == "1";
            string cp = rows.Count > 0 ? Text(rows[0][1]).Trim() : "";
            p_iCpType = (short)(isCp ? 1 : cp.Length > 0 ? 2 : 0);
            p_strCpName = isCp ? p_strEntity : cp;
        }

        #endregion

        #region SQL fragments

        /// <summary>
        /// WHERE condition on the category table p_strTable for transaction type p_strVirType: payment
        /// orders (7) of a counterpart (p_iCpType 1) use its reserved categories, of an entity with a
        /// counterpart the counterpart's categories the entity may access; other types the entity's own.
        /// </summary>
        public string GetCatTransPayClauseForOp(string p_strVirType, string p_strTable, short p_iCpType, string p_strCpName, string p_strEntity)
        {
            string t = Identifier(p_strTable);
            if ((p_strVirType ?? "").Trim() != "7")
                return " " + t + ".VPNAME = " + Sql(p_strEntity) + " ";
            if (p_iCpType == 1)
                return " " + t + ".TYPETRANS = 7 AND " + t + ".RESCP = 1 AND " + t + ".VPNAME = " + Sql(p_strCpName) + " ";
            return " " + t + ".TYPETRANS = 7 AND " + t + ".RESCP = 0 AND " + t + ".VPNAME = " + Sql(p_strCpName) + " AND " + t +
                   ".IDCAT IN (SELECT ORDERPAYACCESS.IDCAT FROM ORDERPAYACCESS WHERE ORDERPAYACCESS.VPNAME = " + Sql(p_strEntity) + ") ";
        }

        static readonly string[] BenefFields = { "BENEF_LABEL", "BENEF_COUNTRY", "BENEF_BANK_NAME", "BENEF_BANK_COUNTRY", "BENEF_BIC_CODE",
                                                 "BENEF_RIB_TYPE", "BENEF_TOWN", "BENEF_BANK_TOWN", "BENEF_RIB" };

        /// <summary>Select-list of the beneficiary named by VIR.p_strColumn (joined by GetLeftOuterJoinBenefInfo); read back by GetXmlBenefInfo.</summary>
        public string GetFieldBenefInfo(string p_strColumn)
        {
            string alias = "BENEF_" + Identifier(p_strColumn);
            return string.Join(",", BenefFields.Select(f => alias + "." + f));
        }

        /// <summary>LEFT OUTER JOIN of the beneficiary named by VIR.p_strColumn: the payer's beneficiary for a counterpart (p_iCpType 1), else the entity's.</summary>
        public string GetLeftOuterJoinBenefInfo(string p_strColumn, short p_iCpType)
        {
            string col = Identifier(p_strColumn), alias = "BENEF_" + col;
            return " LEFT OUTER JOIN BENEF " + alias + " ON " + alias + ".BENEF_NAME = VIR." + col + " AND " + alias + ".VPNAME = " +
                   (p_iCpType == 1 ? "VIR.PAYEUR" : "VIR.VPNAME") + " ";
        }

        /// <summary>The beneficiary columns of GetFieldBenefInfo (the last ones of the row) as XML.</summary>
        public string GetXmlBenefInfo(Array p_arrRows, int p_iRow)
        {
            var sb = new StringBuilder();
            int first = p_arrRows.GetLength(0) - BenefFields.Length;
            for (int i = 0; i < BenefFields.Length; i++)
            {
                string tag = BenefFields[i].ToLowerInvariant();
                sb.Append('<').Append(tag).Append('>').Append(Cdata(Text(p_arrRows.GetValue(first + i, p_iRow)))).Append("</").Append(tag).Append('>');
            }
            return sb.ToString();
        }

        /// <summary>The SEPA countries as an SQL IN-list ('AT','BE',...).</summary>
        public string GetSEPAZoneSQLList() => string.Join(",", IsoData.SepaCountries.Select(Sql));

        /// <summary>An amount as an SQL numeric literal (null when empty).</summary>
        public string AmountToSql(string p_strAmount) =>
            string.IsNullOrWhiteSpace(p_strAmount) ? "null" : ParseAmount(p_strAmount).ToString(Inv);

        #endregion
    }
}
