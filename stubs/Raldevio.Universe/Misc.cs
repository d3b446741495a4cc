// Stand-in for smaller parts of the Raldevio Universe framework that part 002 names: security (plain:
// every feature allowed), the sealing key (a hash of the key values), back-office values, the import mode,
// module enums and localisation (plain), repository plumbing (plain) and the tables of the domestic matrix run.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Setup.Services;

namespace Raldevio.Universe.Core.Security.SecurityManagement
{
    public enum SecurityFeature { SF_None = 0, SF_Module, Level5, ReadExternalTd, CreateExternalTd }
    public enum SecurityObject { Company = 1, CompanyLimited, Debit, Internal, OutgoingTransferTxEdition, ThirdParty, ThirdPartyCommercial, ThirdPartyLimited }

    /// <summary>Security context of the current session (plain: no restriction is applied).</summary>
    public class SecurityManager
    {
        public static SecurityManager Instance { get; } = new SecurityManager();
        public SecurityFeature SecurityFeature { get; set; }
    }

    /// <summary>Seal of a transfer's key values: a hash of them.</summary>
    public static class SealingKeyService
    {
        public static string Generate(Raldevio.Universe.Payment.Core.Services.TransferManagement.ISealingKey key)
        {
            if (key == null) return null;
            string text = string.Join("|", key.Status, key.DebitAccountID, key.CreditAccountID, key.Amount.ToString(System.Globalization.CultureInfo.InvariantCulture), key.CurrencyCode, key.PayeeCode, key.CreationDate.ToString("yyyyMMddHHmmss"));
            using (var sha = System.Security.Cryptography.SHA1.Create())
                return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(text)));
        }
    }
}

namespace Raldevio.Universe.Setup.Services.BackOfficeManagement
{
    [Serializable]
    public class BackOfficeEntity
    {
        public BackOfficeEntity() { }
        public BackOfficeEntity(object owner) { }
        public DateTime? Date { get; set; }
        public int? UserID { get; set; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement
{
    public enum ImportMode { Create = 0, Update }
}

namespace Raldevio.Universe.Core.ComponentManagement
{
    public enum RaldevioModule : short { None = 0, Payment = 1, Cash = 2, Market = 3 }
    public class ModuleTypePropertyConverter : EnumNumBaseConverter<RaldevioModule, short> { }

    /// <summary>Localised names of an enum's values, filled by InitLocalizationList (plain: nothing reads them).</summary>
    public abstract class EnumBaseLocalization<TEnum, TNum>
    {
        protected readonly Dictionary<TNum, string> Localization = new Dictionary<TNum, string>();
        protected virtual void InitLocalizationList() { }
    }
}

namespace Raldevio.Universe.Kernel.Data
{
    /// <summary>DataSet of an entity manager.</summary>
    public class BaseDataSetRowCollection : DataSet { }

    /// <summary>Transaction scope shared by repositories (plain: the database's own transaction).</summary>
    public class BaseTransactionManager
    {
        public static BaseTransactionManager Instance { get; } = new BaseTransactionManager();
    }

    /// <summary>Repository over an entity manager (plain: nothing reads the repository).</summary>
    public class BaseEntityReporitory<TEntity, TManager, TFilter, TKey, TAccessor> where TManager : class
    {
        public BaseEntityReporitory(TManager manager, BaseTransactionManager transactionManager) { }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.WorkFlow.MatrixManagement
{
    using Raldevio.Universe.Payment.Core.Services.MatrixManagement;

    /// <summary>The domestic matrix run: DOMESTIC_MOULD lines make domestic transfers (PAYMENT, DOMESTIC_TRANSFER).</summary>
    public static class DomesticMatrixProcessorFactory
    {
        public static MatrixProcessorHelper GetHelper() => new MatrixProcessorHelper
        {
            MatrixTable = "DOMESTIC_MOULD", MatrixKey = "MOULD_CODE", TransferTables = new[] { "PAYMENT", "DOMESTIC_TRANSFER" },
            Category = Raldevio.Universe.Setup.Services.CashFlowModel.TransactionCategories.Domestic,
        };
    }
}
