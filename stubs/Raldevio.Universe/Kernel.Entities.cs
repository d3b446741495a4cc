// Stand-in for the Raldevio Universe framework kernel (Raldevio.Universe.Kernel.Entities): entity binding
// attributes and converters, entity bases and the entity managers that load, hand out and save entities
// through a DataSet and the database. Written from the calls part 002 makes; only what 002 names.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;

namespace Raldevio.Universe.Kernel.Entities
{
    /// <summary>Binds a property (or, on a class, the entity's main table and key) to a table column.
    /// The group names the member of a composite property value that the column feeds.</summary>
    [AttributeUsage(AttributeTargets.All, AllowMultiple = true, Inherited = true)]
    public class TableBindingAttribute : Attribute
    {
        public TableBindingAttribute(string table, string column) : this(table, column, null) { }
        public TableBindingAttribute(string table, string column, string group) { Table = table; Column = column; Group = group; }
        public string Table { get; }
        public string Column { get; }
        public string Group { get; }
        public virtual Type ConverterType => null;
    }

    /// <summary>Table binding whose value passes through a property converter.</summary>
    [AttributeUsage(AttributeTargets.All, AllowMultiple = true, Inherited = true)]
    public class ConvertableTableBindingAttribute : TableBindingAttribute
    {
        public ConvertableTableBindingAttribute(string table, string column, Type converter) : this(table, column, converter, null) { }
        public ConvertableTableBindingAttribute(string table, string column, Type converter, string group) : base(table, column, group) { Converter = converter; }
        public Type Converter { get; }
        public override Type ConverterType => Converter;
    }

    [AttributeUsage(AttributeTargets.All, AllowMultiple = true, Inherited = true)]
    public class ValidatedPropertyAttribute : Attribute
    {
        public ValidatedPropertyAttribute(params object[] args) { }
    }

    [AttributeUsage(AttributeTargets.All, AllowMultiple = true, Inherited = true)]
    public class PropertyValidationAttribute : Attribute
    {
        public PropertyValidationAttribute(params object[] args) { }
    }

    public enum ValidationTypeID { NotEmpty = 1 }
    public enum ValidationType { MaxLength = 2 }
    public enum RuleType { CheckMaxLength = 1 }
    public enum FieldSize { Invoice = 35 }
    public static class Notification { public const int Validation_Mandatory = 1, Validation_Length = 2, Validation_AmountBetweenMinMax = 3, Validation_MinValue = 4, Validation_PositiveValue = 5; }

    public enum Category { Header = 1, Parties, Payee, Amount, Operation, Detail, Reminder, Notification, BackOffice, Audit, TransferProperties, AdditionalInfo, UDF }

    public enum PropertyCategory { Fields = 1, TransferAmount, GeneralInformations, Critera, BackOfficeParty, Options, Category10 = 10 }
    public enum PropertiesCategory { OPT_TRANSFERT = 1, CC_SYSTEME, DT_TRANSFERT, CC_TRANSFERT, DTF_TRANSFERT }
    public enum PropertyCategories { Notification = 1, OtherInformation, CurrencyOperationData, BasicGeneralData, SpecialInstructions }

    /// <summary>Converts between a property value and its column value.</summary>
    public interface IPropertyConverter
    {
        object ConvertFromDb(object dbValue, Type propertyType);
        object ConvertToDb(object value);
    }

    public class BoolPropertyConverter : IPropertyConverter
    {
        public object ConvertFromDb(object dbValue, Type propertyType)
        {
            if (dbValue == null || dbValue == DBNull.Value) return propertyType == typeof(bool?) ? null : (object)false;
            if (dbValue is bool b) return b;
            if (dbValue is string s) return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("Y", StringComparison.OrdinalIgnoreCase);
            return Convert.ToInt64(dbValue) != 0;
        }
        public object ConvertToDb(object value) => value == null ? (object)DBNull.Value : ((bool)value ? (short)1 : (short)0);
    }

    /// <summary>Stores an enum as its number of type TNum.</summary>
    public class EnumNumBaseConverter<TEnum, TNum> : IPropertyConverter
    {
        public virtual object ConvertFromDb(object dbValue, Type propertyType)
        {
            Type t = Nullable.GetUnderlyingType(propertyType) ?? propertyType;
            if (dbValue == null || dbValue == DBNull.Value) return propertyType != t ? null : Activator.CreateInstance(t);
            return Enum.ToObject(t.IsEnum ? t : typeof(TEnum), Convert.ToInt64(dbValue));
        }
        public virtual object ConvertToDb(object value) => value == null ? (object)DBNull.Value : Convert.ChangeType(Convert.ToInt64(value), typeof(TNum));
    }

    public enum EntityChangeType { NoChange = 0, AddNew, UpdateExisting, Update = UpdateExisting }
    public enum EntityValidationErrorType { Error = 1, Warning }

    /// <summary>Status of an entity's validation; the names the callers use in pairs share a value.</summary>
    public enum EntityValidationStatus
    {
        OK = 0, Ok = 0, Valid = 0, Correct = 0, Succeeded = 0, Successful = 0, Success = 0,
        Error = 1, Failed = 1, Incorrect = 1, Exception = 2, InProcess = 3
    }

    public class EntityNotFoundException : Exception
    {
        public EntityNotFoundException() { }
    }

    public class EntityValidationErrorInfo
    {
        public EntityValidationErrorInfo(string propertyName, int code, string message, EntityValidationStatus status)
        { PropertyName = propertyName; Code = code; Message = message; Status = status; }
        public int Code { get; set; }
        public int propertyErrorCode => Code;
        public EntityValidationStatus Status { get; set; }
        public string PropertyName { get; set; }
        public string Message { get; set; }
        public override string ToString() => Message;
    }

    /// <summary>Base of every bound entity: warnings and errors, and the copy between the entity's bound
    /// properties and DataSet rows.</summary>
    [Serializable]
    public class BaseBaseEntity : IDisposable
    {
        private readonly List<string> m_Warnings = new List<string>();
        private readonly List<string> m_Errors = new List<string>();

        public bool IsNew { get; internal set; } = true;
        public bool IsDeleted { get; internal set; }

        protected virtual void SetPropertyValue<T>(string propertyName, ref T field, T value) => field = value;

        public delegate EntityValidationStatus PropertyValidator<TV>(TV newValue, EntityChangeType changeType);

        /// <summary>Sets the property when its validator does not answer Error.</summary>
        protected virtual void SetPropertyValue<T>(string propertyName, ref T field, T value, PropertyValidator<T> validator)
        {
            if (validator != null && validator(value, IsNew ? EntityChangeType.AddNew : EntityChangeType.UpdateExisting) == EntityValidationStatus.Error) return;
            SetPropertyValue(propertyName, ref field, value);
        }

        protected virtual void SetToUpperPropertyValue(string propertyName, ref string field, string value, PropertyValidator<string> validator)
            => SetPropertyValue(propertyName, ref field, value == null ? null : value.ToUpperInvariant(), validator);

        /// <summary>Records a validation error of a property.</summary>
        protected void AddValidationErrorInfo(string propertyName, int code)
        {
            m_ValidationErrors.Add(new EntityValidationErrorInfo(propertyName, code, propertyName, EntityValidationStatus.Error));
            AddError(propertyName + ": error " + code);
        }
        readonly List<EntityValidationErrorInfo> m_ValidationErrors = new List<EntityValidationErrorInfo>();
        public List<EntityValidationErrorInfo> GetValidationErrors() => m_ValidationErrors;

        protected virtual void SetToUpperPropertyValue(string propertyName, ref string field, string value)
            => SetPropertyValue(propertyName, ref field, value == null ? null : value.ToUpperInvariant());

        protected virtual void SetToUpperPropertyValue<T>(string propertyName, ref string field, string value)
            => SetToUpperPropertyValue(propertyName, ref field, value);

        /// <summary>The warnings collected on the entity, one a line.</summary>
        public virtual string Warnings => string.Join(Environment.NewLine, m_Warnings);
        public virtual IList<string> WarningList => m_Warnings;
        public virtual List<string> Errors => m_Errors;
        public virtual void ClearWarnings() => m_Warnings.Clear();
        public virtual void AddWarning(string message) { if (message != null) m_Warnings.Add(message); }
        public virtual void AddError(string message) { if (message != null) m_Errors.Add(message); }

        /// <summary>The validator of the entity, if it has one.</summary>
        public virtual Raldevio.Universe.Payment.Core.Services.EntityValidationManagement.IBaseValidator Validator => null;

        public virtual void Dispose() { }

        #region binding

        internal static IEnumerable<(MemberInfo member, TableBindingAttribute binding)> Bindings(Type type)
        {
            for (Type t = type; t != null && t != typeof(object); t = t.BaseType)
                foreach (PropertyInfo p in t.GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    foreach (TableBindingAttribute a in p.GetCustomAttributes(typeof(TableBindingAttribute), false))
                        yield return (p, a);
        }

        static object ToProperty(object dbValue, Type type, TableBindingAttribute b)
        {
            if (b.ConverterType != null)
                return ((IPropertyConverter)Activator.CreateInstance(b.ConverterType)).ConvertFromDb(dbValue, type);
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            if (dbValue == null || dbValue == DBNull.Value)
            {
                if (t == typeof(DateTime) && t == type) return Database.DATETIME_DEF_VALUE_FOR_DBNULL;
                return type.IsValueType && t == type ? Activator.CreateInstance(type) : null;
            }
            if (t.IsEnum) return Enum.ToObject(t, Convert.ToInt64(dbValue));
            if (t == typeof(bool) && !(dbValue is bool)) return Convert.ToInt64(dbValue) != 0;
            if (t == typeof(string)) return Convert.ToString(dbValue);
            return Convert.ChangeType(dbValue, t);
        }

        static object ToDb(object value, TableBindingAttribute b)
        {
            if (b.ConverterType != null)
                return ((IPropertyConverter)Activator.CreateInstance(b.ConverterType)).ConvertToDb(value);
            if (value == null) return DBNull.Value;
            if (value is DateTime d && d == Database.DATETIME_DEF_VALUE_FOR_DBNULL) return DBNull.Value;
            if (value is Enum) return Convert.ToInt32(value);
            if (value is bool flag) return flag ? (short)1 : (short)0;
            return value;
        }

        static PropertyInfo GroupMember(Type t, string group) =>
            t.GetProperty(group, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);

        /// <summary>Copies the columns of the given rows (by table name) into the bound properties.</summary>
        public virtual void LoadFromRows(Func<string, DataRow> rowOf)
        {
            foreach (var (m, b) in Bindings(GetType()))
            {
                DataRow row = rowOf(b.Table);
                if (row == null || !row.Table.Columns.Contains(b.Column)) continue;
                var p = (PropertyInfo)m;
                object dbValue = row[b.Column];
                if (b.Group == null)
                {
                    if (p.CanWrite) p.SetValue(this, ToProperty(dbValue, p.PropertyType, b));
                    continue;
                }
                object holder = p.CanRead ? p.GetValue(this) : null;
                if (holder == null && p.CanWrite) { holder = CreateHolder(p.PropertyType); p.SetValue(this, holder); holder = p.GetValue(this); }
                PropertyInfo gm = holder == null ? null : GroupMember(holder.GetType(), b.Group);
                if (gm != null && gm.CanWrite) gm.SetValue(holder, ToProperty(dbValue, gm.PropertyType, b));
            }
        }

        object CreateHolder(Type t)
        {
            if (t.IsInterface || t.IsAbstract) return null;
            ConstructorInfo c = t.GetConstructor(new[] { typeof(object) }) ?? t.GetConstructors().FirstOrDefault(ci => ci.GetParameters().Length == 1 && ci.GetParameters()[0].ParameterType.IsInstanceOfType(this));
            if (c != null) return c.Invoke(new object[] { this });
            return t.GetConstructor(Type.EmptyTypes) != null ? Activator.CreateInstance(t) : null;
        }

        /// <summary>Writes the bound properties into the given rows (by table name).</summary>
        public virtual void SaveToRows(Func<string, DataRow> rowOf)
        {
            foreach (var (m, b) in Bindings(GetType()))
            {
                DataRow row = rowOf(b.Table);
                if (row == null || !row.Table.Columns.Contains(b.Column)) continue;
                DataColumn col = row.Table.Columns[b.Column];
                if (col.AutoIncrement || col.ReadOnly) continue;
                var p = (PropertyInfo)m;
                if (!p.CanRead) continue;
                object value = p.GetValue(this);
                if (b.Group != null)
                {
                    PropertyInfo gm = value == null ? null : GroupMember(value.GetType(), b.Group);
                    if (gm == null || !gm.CanRead) continue;
                    value = gm.GetValue(value);
                }
                object dbv = ToDb(value, b);
                if (dbv != DBNull.Value && col.DataType != dbv.GetType())
                {
                    try { dbv = Convert.ChangeType(dbv, col.DataType); } catch (InvalidCastException) { }
                }
                if (!Equals(row[col], dbv)) row[col] = dbv;
            }
        }

        #endregion
    }

    /// <summary>Plain bound entity with an integer identity.</summary>
    [Serializable]
    public class BaseEntity : BaseBaseEntity
    {
        public BaseEntity() { }
        /// <summary>An entity that is part of another one.</summary>
        protected BaseEntity(BaseEntity ownerEntity) { }

        public virtual int ID { get; set; }
        protected virtual EntityValidationStatus Validate(EntityChangeType changeType)
            => Validator == null ? EntityValidationStatus.OK : Validator.Validate(this, changeType);
    }
}

namespace Raldevio.Universe.Kernel.Entities
{
    /// <summary>Names of the members of composite property values that table bindings feed.</summary>
    public static class GroupName
    {
        public const string Line1 = "Line1", Line2 = "Line2", Line3 = "Line3", Line4 = "Line4", Line5 = "Line5", Line6 = "Line6", Line7 = "Line7";
        public const string Date = "Date", UserID = "UserID";
    }
}
