// Stand-in for the Raldevio Universe setup services (Raldevio.Universe.Setup.Services.*): reference-data
// entities and managers (company, branch, currency, country, third party, bank account, transaction code),
// each reading its table of the `universe` database (db/30_universe_setup.sql) through the stand-in's
// entity managers; the version manager is plain plumbing.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Setup.Services
{
    /// <summary>Setup manager of a reference table: loads all rows once, hands out entities by code.</summary>
    public abstract class SetupManager<TEntity, TFilter, TSelf> : BaseEntityManagerWithDefAccessor<TEntity, DataSet, string, TFilter>
        where TEntity : BaseBaseEntity, new() where TFilter : BaseFilter, new() where TSelf : SetupManager<TEntity, TFilter, TSelf>, new()
    {
        static TSelf s_Instance;
        public static TSelf Instance
        {
            get
            {
                if (s_Instance == null) { var m = new TSelf(); m.Load(); s_Instance = m; }
                return s_Instance;
            }
        }
        public bool IsExist(string code) => !string.IsNullOrEmpty(code) && GetInstance(code) != null;
    }
}

namespace Raldevio.Universe.Setup.Services.VersionManagement
{
    public interface IVersionChangeNotification { void OnVersionChaged(); }

    public enum SupportedVersions { BaseVersion = 0, CommercialFunctionsVersion, CompanySuffixesVersion, ModLEDsHUB, PaymentProfiles }

    /// <summary>Registry of version-change listeners (plain: versions never change in this stand-in, so no
    /// listener is kept or called).</summary>
    public class VersionManager
    {
        public static VersionManager Instance { get; } = new VersionManager();
        public void RegisterForVersionChangeNotification(SupportedVersions version, IVersionChangeNotification listener, bool a = false, bool b = false) { }
    }
}

namespace Raldevio.Universe.Setup.Services.CashFlowModel
{
    /// <summary>Transaction categories. Names that the code uses for the same category share its value
    /// (the manager that sets CashDomestic is read by the validator factory as DomesticTreasury).</summary>
    public enum TransactionCategories
    {
        None = 0,
        Domestic = 1, DomesticTransfer = 1,
        International = 2, InternationalTransfer = 2, International_transfer = 2,
        Commercial = 3, Commercial_transfer = 3, CommercialPayments = 3,
        DomesticTreasury = 64, DomesticTreasuryTransfer = 64, CashDomestic = 64, TreasuryTransfer = 64,
        InternationalTreasury = 65, InternationalTreasuryTransfer = 65, Group_transfer = 65,
        PaymentOrder = 6, PaymentsOrder = 6,
        SEPA = 7,
        ClientDrafts = 8, DomesticDirectDebit = 9, OperatingEntryTakeOut = 10, OperatingEntryPutOn = 11,
        EarlyCredits = 12, BranchNegotiatedCheckIssuance = 13, TreCooperative = 14, ExternalTransfer = 15,
        Cashbook = 16, Cash = 17
    }

    public class TransactionCategoriesPropertyConverter : EnumNumBaseConverter<TransactionCategories, short> { }

    [TableBinding("TRANSACTION_CODE", "TRANSACTION_CODE")]
    public class TransactionCode : BaseEntity
    {
        [TableBinding("TRANSACTION_CODE", "TRANSACTION_CODE")] public string Code { get; set; }
        [TableBinding("TRANSACTION_CODE", "DESCRIPTION")] public string Description { get; set; }
        [ConvertableTableBinding("TRANSACTION_CODE", "TRANSACTION_TYPE", typeof(TransactionCategoriesPropertyConverter))]
        public TransactionCategories TransactionType { get; set; }
    }

    public class TransactionCodeFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter;
        public TransactionCodeFilter() { CodeFilter = CreateFieldExpression(TypeDescriptor.String, "TRANSACTION_CODE", "TRANSACTION_CODE", "CodeFilter"); }
        public override Expression PK_Filter => CodeFilter;
    }
}
