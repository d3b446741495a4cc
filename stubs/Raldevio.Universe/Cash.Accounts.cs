// Stand-in for further parts of the Raldevio Universe framework that part 002 names: account ids of bank
// accounts and third parties (read from BANK_ACCOUNT) and occasional third parties (THP_EXTRAS)
// (Setup.Services.AccountsID), posting sources, the cash transactions and ledger read from their tables,
// and the matrix run that makes transfers from matrix lines; import plumbing is a plain stand-in.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Setup.Services.AccountsID
{
    public enum BafItemType { Undefined = 0, REGULAR_ACCOUNT = 1, IBAN = 2, IBAN_BIS = 3 }
    public enum AccountIDNotFoundReason { None = 0, NotFound }

    /// <summary>One-off third party (payee) of a transfer, kept in THP_EXTRAS.</summary>
    public class OccasionalThirdParty : BaseEntity
    {
        [TableBinding("THP_EXTRAS", "DESCRIPTION")] public string Description { get; set; }
        [TableBinding("THP_EXTRAS", "THP_RESID_FLAG")] public bool ResidentFlag { get; set; }
        [TableBinding("THP_EXTRAS", "THP_ID")] public string AdditionalIdentifier { get; set; }
        [TableBinding("THP_EXTRAS", "BANK_BIC_CODE")] public string BankBICCode { get; set; }
        public BafItemType DefaultFormatType { get; set; }
        [TableBinding("THP_EXTRAS", "ADDRESS_1", "StreetAddress1"), TableBinding("THP_EXTRAS", "ADDRESS_2", "StreetAddress2"), TableBinding("THP_EXTRAS", "ADDRESS_3", "CityZip"), TableBinding("THP_EXTRAS", "AREA", "Area"), TableBinding("THP_EXTRAS", "COUNTRY_CODE", "CountryCode")]
        public Address Address { get; set; } = new Address();
        [TableBinding("THP_EXTRAS", "BANK_COUNTRY_CODE", "CountryCode")]
        public Address BankAddress { get; set; } = new Address();
    }

    /// <summary>Bank account id (RIB/IBAN) of a third party.</summary>
    public class AccountIDThirdParty : IDisposable
    {
        public int BafID { get; set; }
        public object Owner { get; set; }
        public string BankBicCode { get; set; }
        public string CountryCode { get; set; }
        public BafItemType SelectedItemType { get; set; }
        public BafItemType DefaultItemType { get; set; }
        public void Dispose() { }
    }

    /// <summary>Account ids of the group's bank accounts: each bank account has one, its only item, numbered by
    /// the database (BANK_ACCOUNT.R_ACCOUNT_ID).</summary>
    public class AccountIDManagerBank
    {
        public static AccountIDManagerBank Instance { get; } = new AccountIDManagerBank();

        /// <summary>The account id of the bank account whose column holds the value; null when there is none.</summary>
        static AccountIDBank Read(string column, object value)
        {
            var t = new DataTable();
            Database.Instance.Fill(t, "SELECT R_ACCOUNT_ID, COUNTRY_CODE, BIC_CODE FROM BANK_ACCOUNT WHERE " + column + " = @v", new[] { new KeyValuePair<string, object>("@v", value) });
            if (t.Rows.Count == 0) return null;
            DataRow r = t.Rows[0];
            string country = Database.GetStringValue(r["COUNTRY_CODE"]);
            return new AccountIDBank
            {
                BafID = BafManager.Instance.GetFormatDefaultForCountry(country)?.ID ?? 0, CountryCode = country, BankBicCode = Database.GetStringValue(r["BIC_CODE"]),
                DefaultItem = new AccountIDItem { ItemID = Database.GetInt32Value(r["R_ACCOUNT_ID"]) },
            };
        }

        public AccountIDBank GetAccountIDByInstance(int id) => id > 0 ? Read("R_ACCOUNT_ID", id) : null;
        public int GetIDByItemID(int id) => id;
        public AccountIDBank GetDefaultAccountID(string accCode, out AccountIDNotFoundReason reason)
        {
            AccountIDBank id = string.IsNullOrEmpty(accCode) ? null : Read("ACC_CODE", accCode);
            reason = id == null ? AccountIDNotFoundReason.NotFound : AccountIDNotFoundReason.None;
            return id;
        }
    }

    /// <summary>Account ids of third parties: an id is read, as a bank account's, from BANK_ACCOUNT.R_ACCOUNT_ID.</summary>
    public class AccountIDManagerThirdParty
    {
        public static AccountIDManagerThirdParty Instance { get; } = new AccountIDManagerThirdParty();
        public AccountIDThirdParty GetAccountIDByInstance(int id) => AccountIDManagerBank.Instance.GetAccountIDByInstance(id);
        public int GetIDByItemID(int id) => id;
        public AccountIDThirdParty GetAccountID(int id) => GetAccountIDByInstance(id);
        public int GetAccountID(string accCode, int accID) => accID;
        public AccountIDThirdParty GetAccountIDByOwnerIDAndCourencyCode(string owner, string currencyCode, bool useDefault, out AccountIDNotFoundReason reason)
        { reason = AccountIDNotFoundReason.NotFound; return null; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces
{
    /// <summary>A posted transaction a transfer is made from.</summary>
    public interface IPaymentTrnPostSource
    {
        string TransactionCode { get; }
        string TransactionNumber { get; set; }
        string PostedTransactionCode { get; set; }
        string Reference { get; }
        DateTime TransactionDate { get; }
        string DebitAccountCode { get; }
        string CreditAccountCode { get; }
        string CurrencyCode { get; }
        string Description { get; }
        decimal TransactionAmount { get; }
        decimal Rate { get; }
        string Source { get; }
    }

    public interface IPaymentTrnNettingPostSource : IPaymentTrnPostSource
    {
        int DebitAccountId { get; }
        int CreditAccountId { get; }
        string Applicant { get; }
    }

    public interface IPaymentTrnNettingExternalPostSource : IPaymentTrnNettingPostSource
    {
        string THPPayeeCode { get; }
        string THPAccountCurrency { get; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.CommonElements
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
    using Raldevio.Universe.Setup.Services.AccountsID;

    public enum CoreRejectCode { InvalidValue = 1, MandatoryFieldValueMissing = 2 }
    public enum OccasionalThirdPartyErrorCode { DescriptionNull = 1, RegexIdentifierValidation = 2 }

    /// <summary>Values of an imported record, by field name (plain stand-in of the import engine).</summary>
    public class IntegrationStructure
    {
        readonly Dictionary<string, object> m_Values = new Dictionary<string, object>();
        public object this[string field] { get => m_Values.TryGetValue(field, out object v) ? v : null; set => m_Values[field] = value; }
        public string GetStringFieldValue(string field, string defaultValue) => this[field] as string ?? defaultValue;
        public int GetIntFieldValue(string field, int defaultValue) => this[field] == null ? defaultValue : Convert.ToInt32(this[field]);
        public bool GetBooleanFieldValue(string field, bool defaultValue) => this[field] == null ? defaultValue : Convert.ToBoolean(this[field]);
    }

    /// <summary>Import driver (plain stand-in: collects rejects).</summary>
    public class BaseBaseImportProcessor
    {
        public Raldevio.Universe.Payment.Core.Services.WorkFlow.ImportExportManagement.ImportMode ImportMode { get; set; }
        public List<KeyValuePair<int, string>> Rejects { get; } = new List<KeyValuePair<int, string>>();
        public void AddReject(int code, string field) => Rejects.Add(new KeyValuePair<int, string>(code, field));
    }

    public class OccasionalThirdPartyManager { }

    /// <summary>Keeps the occasional payee of a transfer (plain stand-in).</summary>
    public class TransferWithOccasionalTHPHelper
    {
        public TransferWithOccasionalTHPHelper(object transfer) { }
        public OccasionalThirdPartyManager OccasionalTHPManager { get; } = new OccasionalThirdPartyManager();
        public OccasionalThirdParty OccasionalEntity { get; private set; }
        public int OccasionalAccountId { get; set; }
        public void SetOccasionalPayeeEntity(OccasionalThirdParty entity) => OccasionalEntity = entity;
        public void DeleteOccasionalEntity() => OccasionalEntity = null;
    }

    /// <summary>A cash transaction (table CASH_TRANSACTION) that a treasury transfer is made from.</summary>
    [TableBinding("CASH_TRANSACTION", "CASH_TRN_CODE")]
    public class CashTransaction : BaseEntity, IPaymentTrnPostSource
    {
        [TableBinding("CASH_TRANSACTION", "CASH_TRN_CODE")] public string CashTransactionCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "SITE_NUMBER")] public short SiteNumber { get; set; }
        [TableBinding("CASH_TRANSACTION", "TRANSACTION_CODE")] public string TransactionCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "TRANSACTION_NUMBER")] public string TransactionNumber { get; set; }
        [TableBinding("CASH_TRANSACTION", "POSTED_TRN_CODE")] public string PostedTransactionCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "REFERENCE")] public string Reference { get; set; }
        [TableBinding("CASH_TRANSACTION", "TRANSACTION_DATE")] public DateTime TransactionDate { get; set; }
        [TableBinding("CASH_TRANSACTION", "DEBIT_ACC_CODE")] public string DebitAccountCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "CREDIT_ACC_CODE")] public string CreditAccountCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "CUR_CODE")] public string CurrencyCode { get; set; }
        [TableBinding("CASH_TRANSACTION", "DESCRIPTION")] public string Description { get; set; }
        [TableBinding("CASH_TRANSACTION", "AMOUNT")] public decimal TransactionAmount { get; set; }
        [TableBinding("CASH_TRANSACTION", "RATE")] public decimal Rate { get; set; }
        [TableBinding("CASH_TRANSACTION", "SOURCE")] public string Source { get; set; }
    }

    public class CashTransactionFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter, SiteNumberFilter;
        public CashTransactionFilter()
        {
            CodeFilter = CreateFieldExpression(TypeDescriptor.String, "CASH_TRANSACTION", "CASH_TRN_CODE", "CodeFilter");
            SiteNumberFilter = CreateFieldExpression(TypeDescriptor.Integer, "CASH_TRANSACTION", "SITE_NUMBER", "SiteNumberFilter");
        }
        public override Expression PK_Filter => CodeFilter;
    }

    public class CashTransactionsManager : BaseEntityManagerWithDefAccessor<CashTransaction, DataSet, string, CashTransactionFilter>
    {
        /// <summary>Reads the cash transaction of a code and site.</summary>
        public bool TryGetCashTransaction(string code, int siteNumber, out CashTransaction transaction)
        {
            var f = new CashTransactionFilter();
            f.AddExpression(f.CodeFilter == code);
            f.AddExpression(f.SiteNumberFilter == siteNumber);
            Load(f);
            var acc = SearchLoaded(f);
            transaction = acc.Count > 0 ? acc.Current : null;
            return transaction != null;
        }
    }

    /// <summary>A cash ledger entry (table CASH_LEDGER).</summary>
    [TableBinding("CASH_LEDGER", "CASH_LEDGER_ID")]
    public class CashLedger : BaseEntity
    {
        [TableBinding("CASH_LEDGER", "CASH_LEDGER_ID")] public override int ID { get; set; }
        [TableBinding("CASH_LEDGER", "SITE_NUMBER")] public short SiteNumber { get; set; }
        [TableBinding("CASH_LEDGER", "ACC_CODE")] public string AccountCode { get; set; }
        [TableBinding("CASH_LEDGER", "EXT_KEY")] public string ExtKey { get; set; }
        [TableBinding("CASH_LEDGER", "VALUE_DATE")] public DateTime ValueDate { get; set; }
    }

    public class CashLedgerFilter : BaseFilter
    {
        public readonly FieldExpression CashLedgerSiteNumberFilter, CashLedgerAccountCodeFilter, CashLedgerExtKey_Filter, KeyFilter;
        public CashLedgerFilter()
        {
            KeyFilter = CreateFieldExpression(TypeDescriptor.Integer, "CASH_LEDGER", "CASH_LEDGER_ID", "KeyFilter");
            CashLedgerSiteNumberFilter = CreateFieldExpression(TypeDescriptor.Integer, "CASH_LEDGER", "SITE_NUMBER", "CashLedgerSiteNumberFilter");
            CashLedgerAccountCodeFilter = CreateFieldExpression(TypeDescriptor.String, "CASH_LEDGER", "ACC_CODE", "CashLedgerAccountCodeFilter");
            CashLedgerExtKey_Filter = CreateFieldExpression(TypeDescriptor.String, "CASH_LEDGER", "EXT_KEY", "CashLedgerExtKey_Filter");
        }
        public override Expression PK_Filter => KeyFilter;
    }

    public class CashLedgerManager : BaseEntityManagerWithDefAccessor<CashLedger, DataSet, int, CashLedgerFilter>
    {
        public static CashLedgerManager Instance { get; } = new CashLedgerManager();
    }

    public enum FrequencyType : short { None = 0, Daily = 1, Weekly = 2, Monthly = 3, Quarterly = 4, HalfYearly = 5, Yearly = 6 }
    public class FrequencyTypeConverter : EnumNumBaseConverter<FrequencyType, short> { }

    /// <summary>Recurring-payment template: its schedule.</summary>
    [Serializable]
    public abstract class BaseMatrix : BaseBaseEntityUdf
    {
        public abstract string MatrixCode { get; set; }
        public abstract DateTime StartDate { get; set; }
        public abstract FrequencyType Frequency { get; set; }
        public abstract short Gap { get; set; }
        public abstract DateTime? DeadLine { get; set; }
        public abstract DateTime NextExpiry { get; set; }
        public abstract short CreateBefore { get; set; }
        public abstract short Rank { get; set; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.MatrixManagement
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements;

    public interface IMatrixProccesor
    {
        bool ExecMatrix(string trxID, string matrixID);
        bool ExecMatrix(string trxID, string[] listMatrix);
    }

    /// <summary>What a run of one kind of matrix makes: the matrices' table and key column, the tables a
    /// transfer is written to, and the transfer's category.</summary>
    public class MatrixProcessorHelper
    {
        public string MatrixTable { get; set; }
        public string MatrixKey { get; set; }
        public string[] TransferTables { get; set; }
        public TransactionCategories Category { get; set; }
    }

    /// <summary>Runs matrices (recurring-payment templates) into transfers.</summary>
    public static class MatrixProcessorFactory
    {
        /// <summary>For each listed matrix whose expiry (its next expiry, at first its start date), less its days
        /// of anticipation, is reached and not past its deadline: writes a transfer of the helper's category whose
        /// columns take the matrix line's columns of the same name, valued at the expiry, and moves the next expiry
        /// on by its gap of frequency periods. A matrix without frequency is not run. False when a listed matrix
        /// does not exist.</summary>
        public static bool Process(MatrixProcessorHelper helper, string[] matrixIds)
        {
            if (helper == null || matrixIds == null) return false;
            bool own = Database.Instance.CurrentTransaction == null;
            if (own) Database.Instance.BeginNewTransaction();
            try
            {
                bool found = true;
                foreach (string id in matrixIds) found &= Run(helper, id);
                if (own) Database.Instance.CommitTransaction();
                return found;
            }
            catch
            {
                if (own) Database.Instance.RollbackTransaction();
                throw;
            }
        }

        static bool Run(MatrixProcessorHelper h, string id)
        {
            var matrix = new DataTable();
            Database.Instance.Fill(matrix, "SELECT * FROM " + h.MatrixTable + " WHERE " + h.MatrixKey + " = @id", new[] { new KeyValuePair<string, object>("@id", id) });
            if (matrix.Rows.Count == 0) return false;
            DataRow m = matrix.Rows[0];
            var frequency = (FrequencyType)Database.GetInt16Value(m["PERIODICITY"]);
            DateTime expiry = Database.GetDateTimeValue(m["NEXT_EXPIRY"] == DBNull.Value ? m["BEGINNING_DATE"] : m["NEXT_EXPIRY"]);
            if (frequency == FrequencyType.None || expiry == Database.DATETIME_DEF_VALUE_FOR_DBNULL || expiry.AddDays(-Database.GetInt16Value(m["EXPIRY_ANTICIP"])) > DateTime.Today
                || (m["DEADLINE"] != DBNull.Value && expiry > Database.GetDateTimeValue(m["DEADLINE"])))
                return true;

            var own = new Dictionary<string, object>
            {
                ["PAYMENT_CODE"] = TransactionCodeManager.GenerateTransactionNumber(Database.GetStringValue(m["CMP_CODE"]), Database.GetStringValue(m["TRANSACTION_CODE"])),
                ["TYPE"] = (short)h.Category, ["CASH_FLAG"] = (short)0,
                ["ORIGIN"] = (short)Raldevio.Universe.Payment.Core.Services.TransferManagement.TransferSourceType.Matrix, ["ORIGIN_TEXT"] = id,
                ["BOOK_DATE"] = DateTime.Today, ["SELL_BY_DATE"] = expiry,
                ["CREATION_DATE"] = DateTime.Now, ["CREATION_USER_ID"] = Raldevio.Universe.Core.Security.UserManagement.UserManager.Instance.CurrentUserId,
                ["UPDATE_DATE"] = null, ["UPDATE_USER_ID"] = null,
            };
            foreach (string table in h.TransferTables)
            {
                var columns = new DataTable();
                Database.Instance.Fill(columns, "SELECT * FROM " + table + " WHERE 1 = 0");
                var names = columns.Columns.Cast<DataColumn>().Select(c => c.ColumnName).Where(c => own.ContainsKey(c) || matrix.Columns.Contains(c)).ToList();
                var ps = names.Select((c, i) => new KeyValuePair<string, object>("@p" + i, own.TryGetValue(c, out object v) ? v : m[c])).ToList();
                Database.Instance.ExecuteNonQuery("INSERT INTO " + table + " (" + string.Join(",", names.Select(c => "`" + c + "`")) + ") VALUES (" + string.Join(",", ps.Select(p => p.Key)) + ")", ps);
            }

            int gap = Math.Max(1, (int)Database.GetInt16Value(m["GAP"]));
            DateTime next = frequency == FrequencyType.Daily ? expiry.AddDays(gap) : frequency == FrequencyType.Weekly ? expiry.AddDays(7 * gap)
                : frequency == FrequencyType.Monthly ? expiry.AddMonths(gap) : frequency == FrequencyType.Quarterly ? expiry.AddMonths(3 * gap)
                : frequency == FrequencyType.HalfYearly ? expiry.AddMonths(6 * gap) : expiry.AddYears(gap);
            Database.Instance.ExecuteNonQuery("UPDATE " + h.MatrixTable + " SET NEXT_EXPIRY = @next WHERE " + h.MatrixKey + " = @id",
                new[] { new KeyValuePair<string, object>("@next", next), new KeyValuePair<string, object>("@id", id) });
            return true;
        }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.RemittanceManagement
{
    public class BaseRemittanceAttributes { }
    public class BaseRemittanceDBFields { }
}

namespace Raldevio.Universe.Payment.CommonElements
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Setup.Services.AccountsID;

    /// <summary>Occasional beneficiary of a transfer (table THP_EXTRAS, by the transfer's number and category).</summary>
    [TableBinding("THP_EXTRAS", "THP_EXTRAS_ID")]
    public class BeneficiaryOccasionalThirdParty : OccasionalThirdParty
    {
        [TableBinding("THP_EXTRAS", "THP_LEGAL_CODE")] public string CorpIDCode { get; set; }
        [TableBinding("THP_EXTRAS", "THP_ID_TYPE")] public int AdditionalIdentifierType { get; set; }
        [TableBinding("THP_EXTRAS", "PAYMENT_TYPE")] public TransactionCategories TransactionType { get; set; }
        [TableBinding("THP_EXTRAS", "PAYMENT_CODE")] public string TransactionNumber { get; set; }
        [TableBinding("THP_EXTRAS", "THP_EXTRAS_ID")] public int OccasionalThirdPartyID { get; set; }
        public bool AssignInvalidValue { get; set; } = true;
        public bool ForceAssignSamePropertyValue { get; set; }
        public EntityValidationStatus IsValid() => GetValidationErrors().Count == 0 ? EntityValidationStatus.Valid : EntityValidationStatus.Error;
        public List<EntityValidationErrorInfo> GetErrors() => GetValidationErrors();
    }

    public class BeneficiaryOccasionalThirdPartyFilter : BaseFilter
    {
        public readonly FieldExpression KeyFilter, TransactionNumberFilter, TransactionTypeFilter;
        public BeneficiaryOccasionalThirdPartyFilter()
        {
            KeyFilter = CreateFieldExpression(TypeDescriptor.Integer, "THP_EXTRAS", "THP_EXTRAS_ID", "KeyFilter");
            TransactionNumberFilter = CreateFieldExpression(TypeDescriptor.String, "THP_EXTRAS", "PAYMENT_CODE", "TransactionNumberFilter");
            TransactionTypeFilter = CreateFieldExpression(TypeDescriptor.Integer, "THP_EXTRAS", "PAYMENT_TYPE", "TransactionTypeFilter");
        }
        public override Expression PK_Filter => KeyFilter;
    }

    public class BeneficiaryOccasionalThirdPartyManager : BaseEntityManagerWithDefAccessor<BeneficiaryOccasionalThirdParty, DataSet, int, BeneficiaryOccasionalThirdPartyFilter>
    {
        /// <summary>Readies the manager's table (its columns, no rows) for new instances.</summary>
        public void Initialize()
        {
            var f = new BeneficiaryOccasionalThirdPartyFilter();
            f.AddExpression(f.KeyFilter == -1);
            Load(f);
        }

        public BeneficiaryOccasionalThirdParty NewInstance() => GetNewInstance();

        /// <summary>The beneficiary of a transfer, read by the transfer's number and category (no caller gives
        /// a beneficiary its site, so the site is not compared); null when there is none.</summary>
        public BeneficiaryOccasionalThirdParty SearchByTrnNumber(string trnNumber, TransactionCategories trnType, short siteNumber)
        {
            var f = new BeneficiaryOccasionalThirdPartyFilter();
            f.AddExpression(f.TransactionNumberFilter == trnNumber);
            f.AddExpression(f.TransactionTypeFilter == trnType);
            Load(f);
            var acc = SearchLoaded(f);
            return acc.Count > 0 ? acc.Current : null;
        }

        public void DeleteInstance(BeneficiaryOccasionalThirdParty entity) { if (entity != null && !entity.IsNew) DeleteInstance(entity.OccasionalThirdPartyID); }
        public void RejectAllChanges() => DataSet.RejectChanges();
    }

}
