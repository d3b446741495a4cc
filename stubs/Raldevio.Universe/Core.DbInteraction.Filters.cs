// Stand-in for the Raldevio Universe query classes (Raldevio.Universe.Core.DbInteraction.Filters): filters
// made of field expressions that build a parameterised WHERE clause for the database and evaluate the same
// conditions on DataSet rows already loaded.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Raldevio.Universe.Core.DbInteraction.Filters
{
    public enum TypeDescriptor { String = 0, NVarChar, Integer, Decimal, Boolean, Date }

    /// <summary>A condition of a filter.</summary>
    public abstract class Expression
    {
        /// <summary>SQL text of the condition, its values added to the parameters.</summary>
        public abstract string ToSql(List<KeyValuePair<string, object>> parameters);
        /// <summary>Whether a loaded row meets the condition.</summary>
        public abstract bool Evaluate(DataRow row);

        /// <summary>A value given where a condition's operand is expected.</summary>
        public static implicit operator Expression(string value) => new ParamExpression(value);
    }

    /// <summary>A value given to a condition.</summary>
    public class ParamExpression : Expression
    {
        public ParamExpression(object value) { Value = value; }
        public object Value { get; set; }
        public override string ToSql(List<KeyValuePair<string, object>> parameters) => FieldExpression.AddParam(parameters, Value);
        public override bool Evaluate(DataRow row) => true;
    }

    /// <summary>A column of a table; compared with a value it gives a condition. A masked column's
    /// conditions are left out of the filter (NullMasked), whenever the mask is set.</summary>
    public class FieldExpression : Expression
    {
        public FieldExpression(TypeDescriptor type, string tableName, string fieldName, string name)
        { Type = type; TableName = tableName; FieldName = fieldName; Name = name; }

        public TypeDescriptor Type { get; }
        public string TableName { get; }
        public string FieldName { get; }
        public string Name { get; }
        public bool NullMasked { get; set; }

        public static Expression operator ==(FieldExpression f, object value) => new CompareExpression(f, "=", value);
        public static Expression operator !=(FieldExpression f, object value) => new CompareExpression(f, "<>", value);

        public Expression Equal(object value) => new CompareExpression(this, "=", value);
        public Expression In(params object[] values) => new InExpression(this, values);

        public override bool Equals(object obj) => ReferenceEquals(this, obj);
        public override int GetHashCode() => base.GetHashCode();

        // a bare column used as a condition means "is set"
        public override string ToSql(List<KeyValuePair<string, object>> p) => NullMasked ? "1=1" : "`" + FieldName + "` IS NOT NULL";
        public override bool Evaluate(DataRow row) => NullMasked || !row.Table.Columns.Contains(FieldName) || row[FieldName] != DBNull.Value;

        internal static string AddParam(List<KeyValuePair<string, object>> p, object value)
        {
            string name = "@f" + p.Count;
            p.Add(new KeyValuePair<string, object>(name, DbValue(value)));
            return name;
        }

        internal static object DbValue(object value)
        {
            if (value is ParamExpression pe) value = pe.Value;
            if (value == null) return DBNull.Value;
            if (value is Enum) return Convert.ToInt32(value);
            if (value is bool b) return b ? 1 : 0;
            return value;
        }

        /// <summary>Compares a row value with a condition value: numbers as numbers, dates as dates,
        /// text without regard to case (as the database compares it).</summary>
        internal static int? Compare(object rowValue, object value)
        {
            value = DbValue(value);
            bool rn = rowValue == null || rowValue == DBNull.Value, vn = value == DBNull.Value;
            if (rn || vn) return rn && vn ? 0 : (int?)null;
            if (rowValue is bool rb) rowValue = rb ? 1 : 0;
            if (rowValue is DateTime || value is DateTime)
                return DateTime.Compare(Convert.ToDateTime(rowValue), Convert.ToDateTime(value));
            if (IsNumber(rowValue) && IsNumber(value))
                return decimal.Compare(Convert.ToDecimal(rowValue), Convert.ToDecimal(value));
            if (IsNumber(rowValue) && value is string vs && decimal.TryParse(vs, out decimal vd))
                return decimal.Compare(Convert.ToDecimal(rowValue), vd);
            return string.Compare(Convert.ToString(rowValue), Convert.ToString(value), StringComparison.OrdinalIgnoreCase);
        }

        static bool IsNumber(object v) => v is sbyte || v is byte || v is short || v is ushort || v is int || v is uint || v is long || v is ulong || v is decimal || v is double || v is float;
    }

    public class CompareExpression : Expression
    {
        readonly FieldExpression m_Field; readonly string m_Op; readonly object m_Value;
        public CompareExpression(FieldExpression field, string op, object value) { m_Field = field; m_Op = op; m_Value = value; }

        public override string ToSql(List<KeyValuePair<string, object>> p)
        {
            if (m_Field.NullMasked) return "1=1";
            string col = "`" + m_Field.FieldName + "`";
            if (FieldExpression.DbValue(m_Value) == DBNull.Value)
                return col + (m_Op == "<>" ? " IS NOT NULL" : " IS NULL");
            return col + " " + m_Op + " " + FieldExpression.AddParam(p, m_Value);
        }

        public override bool Evaluate(DataRow row)
        {
            if (m_Field.NullMasked || !row.Table.Columns.Contains(m_Field.FieldName)) return true;
            int? c = FieldExpression.Compare(row[m_Field.FieldName], m_Value);
            if (c == null) return m_Op == "<>" && FieldExpression.DbValue(m_Value) == DBNull.Value ? true : false;
            return m_Op == "=" ? c == 0 : c != 0;
        }
    }

    public class InExpression : Expression
    {
        readonly FieldExpression m_Field; readonly object[] m_Values;
        public InExpression(FieldExpression field, object[] values) { m_Field = field; m_Values = values ?? new object[0]; }
        public override string ToSql(List<KeyValuePair<string, object>> p)
        {
            if (m_Field.NullMasked) return "1=1";
            if (m_Values.Length == 0) return "1=0";
            return "`" + m_Field.FieldName + "` IN (" + string.Join(",", m_Values.Select(v => FieldExpression.AddParam(p, v))) + ")";
        }
        public override bool Evaluate(DataRow row)
            => m_Field.NullMasked || !row.Table.Columns.Contains(m_Field.FieldName) || m_Values.Any(v => FieldExpression.Compare(row[m_Field.FieldName], v) == 0);
    }

    /// <summary>Order of loaded rows (plain: no caller makes one, so rows come in the database's order).</summary>
    public class SortExpression { }

    /// <summary>A set of conditions (joined with AND) on one table.</summary>
    public abstract class BaseFilter
    {
        readonly List<Expression> m_Expressions = new List<Expression>();

        protected FieldExpression CreateFieldExpression(TypeDescriptor type, string tableName, string fieldName, string exprName)
            => new FieldExpression(type, tableName, fieldName, exprName);

        public void AddExpression(Expression expression) { if (expression != null) m_Expressions.Add(expression); }

        public virtual Expression PK_Filter => null;
        public virtual string ObjectName => null;

        /// <summary>The WHERE text (without the keyword) of the conditions, or null when there is none.</summary>
        public string BuildWhere(List<KeyValuePair<string, object>> parameters)
            => m_Expressions.Count == 0 ? null : string.Join(" AND ", m_Expressions.Select(e => "(" + e.ToSql(parameters) + ")"));

        public bool Evaluate(DataRow row) => m_Expressions.All(e => e.Evaluate(row));
    }
}
