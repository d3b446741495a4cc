// Stand-in for the Raldevio Universe payment core (Raldevio.Universe.Payment.Core.Services.*): transfer
// entity and manager bases, transfer filters, value holders, profile info, specifications and the
// enums part 002 names. Entity/manager/filter bases run on the stand-in's Kernel data path.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces
{
    public interface IEntityValidation
    {
        string Warnings { get; }
        void AddWarning(string message);
        void ClearWarnings();
        bool IsFormatValid();
    }

    public interface IEntityWithRate
    {
        string CurrencyCode { get; }
        decimal Amount { get; }
        decimal Rate { get; set; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.CommonElements
{
    [Serializable] public class StringLines2 { public StringLines2() { } public StringLines2(object owner) { } public string Line1 { get; set; } public string Line2 { get; set; } }
    [Serializable] public class StringLines3 : StringLines2 { public StringLines3() { } public StringLines3(object owner) { } public string Line3 { get; set; } }
    [Serializable] public class StringLines4 : StringLines3 { public StringLines4() { } public StringLines4(object owner) { } public string Line4 { get; set; } }
    [Serializable] public class StringLines6 : StringLines4 { public StringLines6() { } public StringLines6(object owner) { } public string Line5 { get; set; } public string Line6 { get; set; } }
    [Serializable] public class StringLines7 : StringLines6 { public StringLines7() { } public StringLines7(object owner) { } public string Line7 { get; set; } }

    /// <summary>Entity with user-defined fields of the payment core.</summary>
    [Serializable] public class BaseEntityUdf : Raldevio.Universe.Kernel.Entities.BaseBaseEntityUdf { }
}

namespace Raldevio.Universe.Payment.Core.Services.ReSharper
{
    [AttributeUsage(AttributeTargets.All)] public class NotNullAttribute : Attribute { }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;

    public enum TransferStatus : short { Undefined = 0, New = 1, Inserted = 10, Validated = 20, Sent = 30, Cancelled = 90 }
    public enum TransferSourceType : short { Undefined = 0, BackOffice = 1, NettingProcess = 2, Import = 3, Matrix = 4 }
    public enum CurruncyType : short { InCurrency = 0, OutOfCurrency1 = 1, OutOfCurrency2 = 2 }

    public class TransferStatusPropertyConverter : EnumNumBaseConverter<TransferStatus, short> { }
    public class TransferSourceTypePropertyConverter : EnumNumBaseConverter<TransferSourceType, short> { }

    /// <summary>Who did a back-office step, and when.</summary>
    [Serializable]
    public class BackOfficeEntity : Raldevio.Universe.Setup.Services.BackOfficeManagement.BackOfficeEntity
    {
        public BackOfficeEntity() { }
        public BackOfficeEntity(object owner) : base(owner) { }
    }

    /// <summary>Where a transfer comes from.</summary>
    [Serializable]
    public class TransferSource
    {
        public TransferSource() { }
        public TransferSource(object owner) { }
        public TransferSourceType Type { get; set; }
        public string Text { get; set; }
    }

    public interface IBaseBaseEntity { }

    public interface ISealingKey
    {
        int Status { get; set; }
        int DebitAccountID { get; set; }
        int CreditAccountID { get; set; }
        decimal Amount { get; set; }
        string CurrencyCode { get; set; }
        string PayeeCode { get; set; }
        DateTime CreationDate { get; set; }
    }

    /// <summary>Additional SEPA information kept with a transfer, as its row of PAYMENT_SEPA_ADDINFO
    /// (one a payment, by PAYMENT_CODE).</summary>
    public class SEPAaddInfo
    {
        internal const string Table = "PAYMENT_SEPA_ADDINFO";
        internal static readonly string[] Columns = { "SITE_NUMBER", "DEB_ACC_BIC_CODE", "CRE_ACC_BIC_CODE", "BRANCH_ACC_BIC_CODE", "APPLICANT_DESCR", "PAYOR_DESCR", "PAYEE_DESCR" };
        internal object[] Values => new object[] { SiteNumber, DebitAccountBICcode, CreditAccountBICcode, BranchAccountBICcode, ApplicantDescription, PayorDescription, PayeeDescription };
        internal static SEPAaddInfo FromRow(DataRow r) => new SEPAaddInfo
        {
            SiteNumber = Database.GetInt16Value(r[Columns[0]]), DebitAccountBICcode = Database.GetStringValue(r[Columns[1]]), CreditAccountBICcode = Database.GetStringValue(r[Columns[2]]),
            BranchAccountBICcode = Database.GetStringValue(r[Columns[3]]), ApplicantDescription = Database.GetStringValue(r[Columns[4]]),
            PayorDescription = Database.GetStringValue(r[Columns[5]]), PayeeDescription = Database.GetStringValue(r[Columns[6]]),
        };

        public short SiteNumber { get; set; }
        public string DebitAccountBICcode { get; set; }
        public string CreditAccountBICcode { get; set; }
        public string BranchAccountBICcode { get; set; }
        public string ApplicantDescription { get; set; }
        public string PayorDescription { get; set; }
        public string PayeeDescription { get; set; }
    }

    public class BaseProfileInfo
    {
        public int FormatType { get; set; }
    }

    public interface IProfileInfo
    {
        int FormatType { get; set; }
        int RegimeType { get; set; }
        int ProtocolType { get; set; }
        string Correspondence { get; set; }
        bool AdjustFlag { get; set; }
    }

    /// <summary>A transfer as the framework sees it.</summary>
    public interface IBaseTransferEntity : IBaseBaseEntity, IDisposable
    {
        SEPAaddInfo SEPAaddInfo { get; set; }
        string TransactionCode { get; set; }
        string TransactionNumber { get; set; }
        string Reference { get; set; }
        string CompanyCode { get; set; }
        decimal Amount { get; set; }
        string CurrencyCode { get; set; }
        decimal Rate { get; set; }
        TransferSource Source { get; }
        TransactionCategories TransactionCategory { get; set; }
        string BranchBicCode { get; }
        string BranchCountryCurrencyCode { get; }
        CurruncyType BranchCountryCurrencyInOutType { get; }
        string Sealing_Key { get; set; }
        IProfileInfo SetupProfileInfo { get; }
        IBaseValidator Validator { get; }
        EntityValidationStatus IsValid();
        void SetErrors(List<EntityValidationErrorInfo> errors);
    }

    public interface IPropertyValideatedEntity { }
    public interface IBaseTransferWithOccasionalTHP { }
    public interface IBaseTransferTemplate<T> { }

    /// <summary>A transfer manager whatever its kind.</summary>
    public interface IBasePaymentEntityManager
    {
        int GetEntityByReference(string reference, out BaseEntity entity);
        object GetNewInstance();
        void SaveInstanceChangesToDataSet(BaseEntity entity);
        void SaveAllChangesToDB(DataSetHelperUpdateMode updateMode);
        void Load(BaseFilter filter);
    }

    /// <summary>Plain helpers of the transfer rules; each failing check writes a warning on the transfer.</summary>
    public static class TransferService
    {
        static bool Warn(object transfer, string message)
        {
            if (transfer is IEntityValidation v) v.AddWarning(message);
            else if (transfer is BaseBaseEntity b) b.AddWarning(message);
            return false;
        }
        public static bool StringLengthValidation(string value, int maxLength, object transfer, string name)
            => value == null || value.Length <= maxLength || Warn(transfer, name + ": more than " + maxLength + " characters");
        public static bool AmountMinValueValidation(decimal amount, decimal min, object transfer, string name)
            => amount >= min || Warn(transfer, name + ": less than " + min);
        public static bool AmountMaxValueValidation(decimal amount, decimal max, object transfer, string name)
            => amount <= max || Warn(transfer, name + ": more than " + max);
        /// <summary>The transfer currency must be the branch country's, unless the branch currency is out of the currency zone.</summary>
        public static bool CurrencyValidation(string branchCountryCurrencyCode, string currencyCode, CurruncyType branchCountryCurrencyInOutType)
            => string.IsNullOrEmpty(branchCountryCurrencyCode) || string.IsNullOrEmpty(currencyCode)
               || branchCountryCurrencyInOutType != CurruncyType.InCurrency || string.Equals(branchCountryCurrencyCode, currencyCode, StringComparison.OrdinalIgnoreCase);
        /// <summary>Of two currencies, the one quotations are made in: the one in the currency zone, else the first.</summary>
        public static Raldevio.Universe.Setup.Services.CurrencyManagement.Currency GetReferenceCurrency(Raldevio.Universe.Setup.Services.CurrencyManagement.Currency first, Raldevio.Universe.Setup.Services.CurrencyManagement.Currency second)
            => first == null ? second : (second != null && first.InOutType != CurruncyType.InCurrency && second.InOutType == CurruncyType.InCurrency ? second : first);
        public static bool EnumRequiredValueValidation(object value, object transfer, string name)
            => (value != null && Convert.ToInt64(value) != 0) || Warn(transfer, name + " is required");
    }

    /// <summary>Base of transfer filters: the common transfer columns, each made by the concrete filter.</summary>
    public abstract class BaseTransferFilter : BaseFilter
    {
        public readonly FieldExpression KeyFilter, ReferenceFilter, TransactionCategoryFilter, TransferStatusFilter, TransactionNumberFilter,
            CompanyFilter, ThirdPartyFilter, CurrencyFilter, AmountFilter, OriginFilter, TransactionDateFilter, TransactionCodeFilter,
            DepositCodeFilter, OccasionalFlagFilter, CashFlagFilter;

        protected BaseTransferFilter()
        {
            KeyFilter = NewKeyFilter("KeyFilter");
            ReferenceFilter = NewReferenceFilter("ReferenceFilter");
            TransactionCategoryFilter = NewTransactionCategoryFilter("TransactionCategoryFilter");
            TransferStatusFilter = NewTransferStatusFilter("TransferStatusFilter");
            TransactionNumberFilter = NewTransferNumberFilter("TransactionNumberFilter");
            CompanyFilter = NewCompanyFilter("CompanyFilter");
            ThirdPartyFilter = NewThirdPartyFilter("ThirdPartyFilter");
            CurrencyFilter = NewCurrencyFilter("CurrencyFilter");
            AmountFilter = NewAmountFilter("AmountFilter");
            OriginFilter = NewOriginFilter("OriginFilter");
            TransactionDateFilter = NewTransactionDateFilter("TransactionDateFilter");
            TransactionCodeFilter = NewTransactionCodeFilter("TransactionCodeFilter");
            DepositCodeFilter = NewDepositCodeFilter("DepositCodeFilter");
            OccasionalFlagFilter = NewOccasionalFlagFilter("OccasionalFlagFilter");
            CashFlagFilter = NewCashFlagFilter("CashFlagFilter");
        }

        public override string ObjectName => null;
        public override Expression PK_Filter => KeyFilter;

        public abstract FieldExpression NewKeyFilter(string exprName);
        public abstract FieldExpression NewReferenceFilter(string exprName);
        public abstract FieldExpression NewTransactionCategoryFilter(string exprName);
        public abstract FieldExpression NewTransferStatusFilter(string exprName);
        public abstract FieldExpression NewTransferNumberFilter(string exprName);
        public abstract FieldExpression NewCompanyFilter(string exprName);
        public abstract FieldExpression NewThirdPartyFilter(string exprName);
        public abstract FieldExpression NewCurrencyFilter(string exprName);
        public abstract FieldExpression NewAmountFilter(string exprName);
        public abstract FieldExpression NewOriginFilter(string exprName);
        public abstract FieldExpression NewTransactionDateFilter(string exprName);
        public abstract FieldExpression NewTransactionCodeFilter(string exprName);
        public abstract FieldExpression NewDepositCodeFilter(string exprName);
        public abstract FieldExpression NewOccasionalFlagFilter(string exprName);
        public abstract FieldExpression NewCashFlagFilter(string exprName);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces
{
    using Raldevio.Universe.Setup.Services.CashFlowModel;

    /// <summary>Makes the status and format validators of a transaction category.</summary>
    public interface IBaseCustomValidatorFactory
    {
        IBaseCustomValidator CreateStatusValidator(TransactionCategories transactionType);
        IBaseCustomValidator CreateFormatValidator(TransactionCategories transactionType, int format);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;

    public interface ITransferValidatedEntity : IEntityValidation, IPropertyValideatedEntity { }
}

namespace Raldevio.Universe.Kernel.Data
{
    /// <summary>Names of the database objects.</summary>
    public static class DbObjects
    {
        public static class DbObjectConstants
        {
            public static class Tables { public const string PAYMENT = "PAYMENT"; }
        }
    }
}
