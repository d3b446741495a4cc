// Stand-in for the Raldevio Universe transfer bases (Raldevio.Universe.Payment.Core.Services.TransferManagement
// and the UDF entity layer): bound transfer entities over PAYMENT and their child tables (their SEPA details
// among them), their managers on the stand-in's data path, profile info and specifications (combined with
// And, codes looked up through the setup managers).
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Core.Technical.EntryPoints.Attributes
{
    [AttributeUsage(AttributeTargets.All, AllowMultiple = true)]
    public class ClassHasEntryPointAttribute : Attribute { }
}

namespace Raldevio.Universe.Core.Udf.Services.Entities
{
    /// <summary>Names the child table an entity's user-defined fields are kept in.</summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true, Inherited = true)]
    public class UdfTableBindingAttribute : Attribute
    {
        public UdfTableBindingAttribute(string table) { Table = table; }
        public string Table { get; }
    }

    public abstract class BaseEntityManagerUdf<TEntity, TDataSet, TKey, TFilter, TAccessor> : BaseEntityManager<TEntity, TDataSet, TKey, TFilter, TAccessor>
        where TEntity : BaseBaseEntity, new()
        where TDataSet : DataSet, new()
        where TFilter : BaseFilter, new()
        where TAccessor : BaseEntityManagerReadOnly<TEntity, TDataSet, TKey, TFilter, TAccessor>.Accessor, new()
    {
    }
}

namespace Raldevio.Universe.Kernel.Entities
{
    /// <summary>Entity with user-defined fields ZU_01..ZU_10.</summary>
    [Serializable]
    public class BaseBaseEntityUdf : BaseEntity
    {
        string[] m_Udf = new string[10];
        public string ZU_01 { get => m_Udf[0]; set => m_Udf[0] = value; }
        public string ZU_02 { get => m_Udf[1]; set => m_Udf[1] = value; }
        public string ZU_03 { get => m_Udf[2]; set => m_Udf[2] = value; }
        public string ZU_04 { get => m_Udf[3]; set => m_Udf[3] = value; }
        public string ZU_05 { get => m_Udf[4]; set => m_Udf[4] = value; }
        public string ZU_06 { get => m_Udf[5]; set => m_Udf[5] = value; }
        public string ZU_07 { get => m_Udf[6]; set => m_Udf[6] = value; }
        public string ZU_08 { get => m_Udf[7]; set => m_Udf[7] = value; }
        public string ZU_09 { get => m_Udf[8]; set => m_Udf[8] = value; }
        public string ZU_10 { get => m_Udf[9]; set => m_Udf[9] = value; }
    }
}

namespace Raldevio.Universe.Kernel.Data
{
    public interface IBaseBaseEntityManager<TEntity, TFilter, TKey, TAccessor>
    {
        TAccessor SearchLoaded(TFilter filter);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;

    /// <summary>Format, regime, protocol and options of a payment profile.</summary>
    public class PaymentProfileInfo : BaseProfileInfo, IProfileInfo
    {
        public PaymentProfileInfo() { }
        public PaymentProfileInfo(object owner) { }
        /// <summary>Property names of the profile info.</summary>
        public static class AttributeNames
        {
            public const string FormatType = "FormatType", RegimeType = "RegimeType", ProtocolType = "ProtocolType",
                Correspondence = "Correspondence", AdjustFlag = "AdjustFlag", Description = "Description", Description2 = "Description2";
        }
        public int RegimeType { get; set; }
        public int ProtocolType { get; set; }
        public string Correspondence { get; set; }
        public bool AdjustFlag { get; set; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement
{
    using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
    using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;

    /// <summary>Base of the transfer entities: UDF fields, warnings, validator and specification hooks,
    /// profile lookup.</summary>
    [Serializable]
    public class BaseTransferEntity<T> : BaseBaseEntityUdf, IEntityValidation where T : class
    {
        public const int AlphaNumericSpaceValidationType = 3;

        [NonSerialized] IProfileInfo m_ProfileInfo;
        bool m_IsFormatValid = true;

        public virtual SEPAaddInfo SEPAaddInfo { get; set; }
        protected virtual Specification<T> Specification => null;

        /// <summary>Whether the transfer met its format rules at its last validation.</summary>
        public virtual bool IsFormatValid() => m_IsFormatValid;
        internal void SetFormatValidFlag(bool value) => m_IsFormatValid = value;

        /// <summary>The profile (format, regime...) of the transfer, found once from its parameters.</summary>
        public virtual IProfileInfo SetupProfileInfo
        {
            get
            {
                if (m_ProfileInfo == null || IsProfileParamsChanged()) m_ProfileInfo = GetProfileInfo() as IProfileInfo;
                return m_ProfileInfo;
            }
        }
        protected virtual BaseProfileInfo GetProfileInfo() => null;
        protected virtual bool IsProfileParamsChanged() => false;

        /// <summary>Called with the transfer at the end of each validation by its validator.</summary>
        public virtual void SetValidationStatus(IBaseTransferEntity entity) { }

        /// <summary>Also takes the transfer's SEPA details from its PAYMENT_SEPA_ADDINFO row, when it has one.</summary>
        public override void LoadFromRows(Func<string, DataRow> rowOf)
        {
            base.LoadFromRows(rowOf);
            DataRow row = rowOf(SEPAaddInfo.Table);
            if (row != null && this is IBaseTransferEntity transfer) transfer.SEPAaddInfo = SEPAaddInfo.FromRow(row);
        }

        /// <summary>Validates the transfer with its validator (general, status and format rules).</summary>
        public virtual EntityValidationStatus IsValid()
        {
            ClearWarnings();
            Errors.Clear();
            return Validator == null ? EntityValidationStatus.OK : Validator.Validate(this, IsNew ? EntityChangeType.AddNew : EntityChangeType.UpdateExisting);
        }

        /// <summary>Adds validation errors to the transfer.</summary>
        public virtual void SetErrors(List<EntityValidationErrorInfo> errors)
        {
            if (errors != null) foreach (var e in errors) AddError(e.PropertyName + ": " + e.Message);
        }

        /// <summary>Runs the transfer's specification against it.</summary>
        public virtual bool IsSatisfiedBy(StringBuilder warnings) => Specification == null || Specification.IsSatisfiedBy(this as T, warnings);
    }

    /// <summary>Manager of one kind of transfer over PAYMENT and its child tables.</summary>
    public abstract class BaseTransferEntityManager<TEntity, TDataSet, TFilter, TAccessor> : Raldevio.Universe.Core.Udf.Services.Entities.BaseEntityManagerUdf<TEntity, TDataSet, int, TFilter, TAccessor>, IBasePaymentEntityManager
        where TEntity : BaseBaseEntityUdf, IBaseTransferEntity, new()
        where TDataSet : DataSet, new()
        where TFilter : BaseTransferFilter, new()
        where TAccessor : BaseEntityManagerReadOnly<TEntity, TDataSet, int, TFilter, TAccessor>.Accessor, new()
    {
        protected object entityWithOccasionalTHP;
        protected static class TransactionStatuses { public const TransferStatus Blank = TransferStatus.Undefined; }

        /// <summary>A transfer's SEPA details are its PAYMENT_SEPA_ADDINFO row, a child of its PAYMENT row by
        /// PAYMENT_CODE: read, written and deleted with the transfer's rows.</summary>
        protected BaseTransferEntityManager()
        {
            DataTable payment = m_DS.Tables["PAYMENT"];
            if (payment == null || !payment.Columns.Contains("PAYMENT_CODE") || m_DS.Tables.Contains(SEPAaddInfo.Table)) return;
            DataTable t = m_DS.Tables.Add(SEPAaddInfo.Table);
            t.Columns.Add(SEPAaddInfo.Table + "_ID", typeof(int)).AutoIncrement = true;
            t.Columns.Add("PAYMENT_CODE", typeof(string));
            t.Columns.Add(SEPAaddInfo.Columns[0], typeof(short));
            foreach (string c in SEPAaddInfo.Columns.Skip(1)) t.Columns.Add(c, typeof(string));
            m_DS.Relations.Add(payment.TableName + "_" + t.TableName, payment.Columns["PAYMENT_CODE"], t.Columns["PAYMENT_CODE"], false);
        }

        /// <summary>Writes the transfer's SEPA details into its PAYMENT_SEPA_ADDINFO row under its row of the
        /// given table (adding the row when it has none); SaveAllChangesToDB stores them with the transfer.</summary>
        protected void AddSetupInfo(TEntity instance, string table)
        {
            DataRelation rel = m_DS.Relations[table + "_" + SEPAaddInfo.Table];
            DataRow parent = rel == null || instance?.SEPAaddInfo == null ? null : RowOf(instance, table);
            if (parent == null) return;
            DataRow row = parent.GetChildRows(rel).FirstOrDefault() ?? rel.ChildTable.NewRow();
            object[] values = new object[] { parent[rel.ParentColumns[0]] }.Concat(instance.SEPAaddInfo.Values).ToArray();
            string[] columns = new[] { rel.ChildColumns[0].ColumnName }.Concat(SEPAaddInfo.Columns).ToArray();
            for (int i = 0; i < columns.Length; i++)
                if (!Equals(row[columns[i]], values[i] ?? DBNull.Value)) row[columns[i]] = values[i] ?? DBNull.Value;
            if (row.RowState == DataRowState.Detached) rel.ChildTable.Rows.Add(row);
        }

        int IBasePaymentEntityManager.GetEntityByReference(string reference, out BaseEntity entity) { entity = null; return 0; }
        object IBasePaymentEntityManager.GetNewInstance() => GetNewInstance();
        void IBasePaymentEntityManager.SaveInstanceChangesToDataSet(BaseEntity entity) => SaveInstanceChangesToDataSet(entity as TEntity);
        void IBasePaymentEntityManager.SaveAllChangesToDB(DataSetHelperUpdateMode updateMode)
            => SaveAllChangesToDB(updateMode, false, DataSetUpdateTarget.All, EntityManagerManagerTransactionMode.Default);
        void IBasePaymentEntityManager.Load(BaseFilter filter) => Load(filter as TFilter);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications
{
    public interface ISpecification<T>
    {
        bool IsSatisfiedBy(T obj, StringBuilder warnings);
        ISpecification<T> And(ISpecification<T> other);
    }

    public class AndSpecification<T> : ISpecification<T>
    {
        readonly ISpecification<T> m_A, m_B;
        public AndSpecification(ISpecification<T> a, ISpecification<T> b) { m_A = a; m_B = b; }
        /// <summary>Both parts are checked, so the warnings of each are collected.</summary>
        public bool IsSatisfiedBy(T obj, StringBuilder warnings) { bool a = m_A.IsSatisfiedBy(obj, warnings); bool b = m_B.IsSatisfiedBy(obj, warnings); return a && b; }
        public ISpecification<T> And(ISpecification<T> other) => new AndSpecification<T>(this, other);
    }

    /// <summary>A rule over an object; the compound rule is built once by Initialize.</summary>
    public abstract class Specification<T> : ISpecification<T>
    {
        bool m_Initialized;
        readonly object m_Lock = new object();
        protected virtual void Initialize() { }
        protected virtual bool IsSatisfiedByCompound(T obj, StringBuilder warnings) => true;
        public bool IsSatisfiedBy(T obj, StringBuilder warnings)
        {
            lock (m_Lock) { if (!m_Initialized) { Initialize(); m_Initialized = true; } }
            return IsSatisfiedByCompound(obj, warnings ?? new StringBuilder());
        }
        public ISpecification<T> And(ISpecification<T> other) => new AndSpecification<T>(this, other);
    }

    /// <summary>Checks that the code held in a property of the object exists in a setup manager.</summary>
    public class CodeExistSpecification<TObj, TManager, TEntity, TKey, TFilter> : ISpecification<TObj> where TManager : class
    {
        readonly string m_Property; readonly TManager m_Manager;
        public CodeExistSpecification(string propertyName, bool mandatory, TManager manager, params object[] securityObjects)
        { m_Property = propertyName; CodeIsMandatory = mandatory; m_Manager = manager; }
        public bool CodeIsMandatory { get; set; }
        /// <summary>A disabled check is always met.</summary>
        public bool Enabled { get; set; } = true;

        public bool IsSatisfiedBy(TObj obj, StringBuilder warnings)
        {
            if (!Enabled) return true;
            PropertyInfo p = obj?.GetType().GetProperty(m_Property, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
                ?? typeof(TObj).GetProperty(m_Property) ?? typeof(TObj).GetInterfaces().Select(i => i.GetProperty(m_Property)).FirstOrDefault(x => x != null);
            object code = p?.GetValue(obj);
            if (code == null || (code is string s && s.Length == 0))
            {
                if (!CodeIsMandatory) return true;
                warnings?.AppendLine(m_Property + " is required");
                return false;
            }
            if (m_Manager is IEntityLookup l && l.FindInstance(code) != null) return true;
            warnings?.AppendLine(m_Property + " '" + code + "' does not exist");
            return false;
        }
        public ISpecification<TObj> And(ISpecification<TObj> other) => new AndSpecification<TObj>(this, other);
    }
}
