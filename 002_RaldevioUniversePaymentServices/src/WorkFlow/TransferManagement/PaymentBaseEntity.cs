/*
 * Holds one payment record, with each property mapped to a column of the PAYMENT table (and the
 * key fields to PAYMENT_SEALING) through attributes that also carry validation rules and
 * categories; the inherited SetPropertyValue and SetToUpperPropertyValue helpers store the values
 * and raise change notification. Related records (debit and payee bank accounts, currency, issuing
 * branch, companies) are fetched on first read from manager singletons and cached. The account and
 * currency setters drop their cached entity when the code changes, while the branch and company
 * getters compare the current code with the last code they looked up. Assigning Rate runs through
 * GetRate, which returns 1 when no conversion applies, or otherwise a converter-derived system
 * rate or the value supplied. Workflow profile settings are copied into ProfileInfo by
 * SetValidationStatus, and CheckSealingKey compares the stored sealing key with one generated from
 * a caller's key.
 */
using System;
using Raldevio.Universe.Core.Security.UserManagement;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.Parties;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Market.Services.CurrencyManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CompanyManagement;
using Raldevio.Universe.Setup.Services.CountryManagement;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.Security.UserManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Setup.Services.CurrencyManagement;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// T must be a reference type implementing IBaseBaseEntity and is passed straight to
    /// BaseTransferEntity; the IEntityValidation and IPaymentBaseEntity members at the end are
    /// explicit implementations that forward to inherited members.
    /// </summary>
    public class PaymentBaseEntity<T> : BaseTransferEntity<T>, IPaymentBaseEntity, IEntityValidation where T : class, IBaseBaseEntity
    {
        #region fields
        /// <summary>
        /// Payee company code; CmpPayeeCodeEntity looks it up only when it is non-null and differs
        /// from old_CmpPayeeCode.
        /// </summary>
        protected string m_cmpPayeeCode;
        protected string m_cmpPayeeAccount;
        /// <summary>
        /// Starts as an empty string rather than null; ApplicantCodeEntity skips its lookup only
        /// when this field is null.
        /// </summary>
        protected string m_applicantCode=string.Empty;
        /// <summary>
        /// Cached payee bank account, filled by GetCmpPayeeAccountEntity and dropped by the
        /// CmpPayeeAccount setter when the code changes.
        /// </summary>
        protected BankAccountEntity m_CmpPayeeAccountEntity;
        private bool m_thpOccasionalFlag;
        private string m_transactionCode;
        protected string m_transactionNumber;
        private string m_reference;
        private string m_linkNumber;
        private TransferStatus m_status;
        private string m_payerCode;
        /// <summary>
        /// Starts empty so the ordinal comparison in the DebitAccount setter always has a non-null
        /// left side.
        /// </summary>
        private string m_debitAccount = string.Empty;
        private int? m_debitAccountID;
        /// <summary>
        /// Cache for DefaultDebitAccountID, derived from m_debitAccountID and reset whenever that
        /// ID changes.
        /// </summary>
        private int? m_DefaultDebitAccountID;
        private decimal m_transactionAmount;
        private string m_currencyCode;
        protected decimal m_rate;
        /// <summary>
        /// Transaction and value dates default to the moment the instance is built, not to the
        /// database null date used by the back-office dates below.
        /// </summary>
        private DateTime m_transactionDate = DateTime.Now;
        protected DateTime m_valueDate = DateTime.Now;
        private StringLines4 m_reasons;
        private string m_budgetCode;
        private string m_countryCode;
        private string m_economicCode;
        private StringLines2 m_freeText;
        private BackOfficeEntity m_creation;
        private BackOfficeEntity m_update;
        private BackOfficeEntity m_validation;
        private BackOfficeEntity m_permission;
        private BackOfficeEntity m_preparation;
        private BackOfficeEntity m_delivery;
        private TransferSource m_source;
        protected bool m_ticketFlag;
        /// <summary>
        /// Signing, sending and payment dates start at Database.DATETIME_DEF_VALUE_FOR_DBNULL, the
        /// same value given to the lazily created Update, Validation, Permission, Preparation and
        /// Delivery stamps.
        /// </summary>
        private DateTime m_signingDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;
        private DateTime m_sendingDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;
        private DateTime m_paymentDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;
        protected string m_issuingBranch=string.Empty;
        protected short m_siteNumber;
        public string srTransactionCode = SR.TransactionCode;
        public string srTransactionNumber = SR.TransactionNumber;
        public string srReference = SR.Reference;
        public string srLinkNumber = SR.LinkNumber;
        private TransactionCategories m_transactionCategory;
        private bool m_cashFlag;
        private int m_paymentID;
        private PaymentProfileInfo m_profileInfo;
        private short m_rank;
        private string m_remittanceNumber;
        /// <summary>
        /// Plain flag with no table binding and no change notification.
        /// </summary>
        private bool mWithTP;
        private short m_remittanceSiteNumber;
        private bool m_exportedFlag;
        private SEPAaddInfo m_SEPAaddInfo;
        /// <summary>
        /// Account identifier text, upper-cased by its setter and not table-bound.
        /// </summary>
        private string m_DebitAccountIDvalue;
        private BafItemType m_DebitAccountIDtype;
        /// <summary>
        /// Cached debit bank account; the DebitAccount setter clears it together with
        /// m_DebitAccountBranchCountry so both are fetched again for the new code.
        /// </summary>
        protected BankAccountEntity m_DebitAccountEntity;
        private string m_DebitAccountBranchCountry;
        /// <summary>
        /// Last lookup string built or parsed by DebitAccountLookupValue.
        /// </summary>
        private string m_DebitAccountLookupValue;
        private Currency m_CurrencyCodeEntity;
        /// <summary>
        /// Issuing branch code that m_IssuingBranchEntity was last loaded for; null means no lookup
        /// has run yet.
        /// </summary>
        private string oldIssuingBranch = null;
        protected Branch m_IssuingBranchEntity;
        /// <summary>
        /// Country currency of the issuing branch, cached by BranchCountryCurrencyCode; the in/out
        /// type on the next line is filled in the same step.
        /// </summary>
        private string creditAccountBranchCountryCurrencyCode = null;
        private CurruncyType creditAccountBranchCountryCurrencyInOutType;
        /// <summary>
        /// Each old_ field records the code its paired entity cache was loaded for, so the getter
        /// fetches again only when the code moves.
        /// </summary>
        private string old_ApplicantCode;
        private Company m_ApplicantCodeEntity;
        private string old_CmpPayeeCode;
        private Company m_CmpPayeeCodeEntity;
        private string old_PayerCode;
        private Company m_PayerCodeEntity;
        /// <summary>
        /// Result of the last SetupProfileInfo read; SetValidationStatus copies profile settings
        /// out of it.
        /// </summary>
        private PaymentProfileInfo m_SetupInfo;
        #endregion
        #region construcrors
        /// <summary>
        /// Reading Creation creates its BackOfficeEntity on demand, so every new payment starts
        /// with a creation stamp of the current user and time while the other stamps keep the
        /// database null date.
        /// </summary>
        public PaymentBaseEntity()
        {
            Creation.UserID = UserManager.Instance.CurrentUserId;
            Creation.Date = DateTime.Now;
        }
        #endregion
        #region dispose
        /// <summary>
        /// Drops the lazily created child objects and cached lookups so later reads build or fetch
        /// them again, then lets the base class release its own state; code strings and the old_
        /// keys are left as they are.
        /// </summary>
        public override void Dispose()
        {
            m_CmpPayeeAccountEntity = null;
            m_reasons = null;
            m_freeText = null;
            m_creation = null;
            m_validation = null;
            m_update = null;
            m_permission = null;
            m_preparation = null;
            m_delivery = null;
            m_source = null;
            m_profileInfo = null;
            m_SetupInfo=null;
            m_SEPAaddInfo = null;
            m_DebitAccountEntity = null;
            m_CurrencyCodeEntity = null;
            m_IssuingBranchEntity = null;
            m_ApplicantCodeEntity = null;
            m_CmpPayeeCodeEntity = null;
            m_PayerCodeEntity = null;
            base.Dispose();
        }
        #endregion

        [ConvertableTableBinding("PAYMENT", "THP_EXTRA_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(Category.Parties)]
        public bool THPOccasionalFlag
        {
            get { return m_thpOccasionalFlag; }
            set 
            {
                // Latches: once HadOccasionalThp is true, later assignments of false to
                // THPOccasionalFlag do not clear it. Example: set true, then false, and
                // THPOccasionalFlag reads false while HadOccasionalThp stays true.
                HadOccasionalThp = HadOccasionalThp ? true : value;
                SetPropertyValue("THPOccasionalFlag", ref m_thpOccasionalFlag, value); 
            }
        }
        /// <summary>
        /// Not table-bound and publicly settable, so the latch can be reset only by assigning it
        /// directly.
        /// </summary>
        public bool HadOccasionalThp { get; set; }

        [TableBinding("PAYMENT", "TRANSACTION_CODE")]
        [PropertyValidation(true, Notification.Validation_Mandatory)]
        [PropertyCategory(Category.Header)]
        public string TransactionCode
        {
            get 
            { 
                return m_transactionCode; 
            }
            set 
            { 
                // Stored upper-cased, and the change passes through TransactionCodeValidation
                // before it is accepted.
                SetToUpperPropertyValue("TransactionCode", ref m_transactionCode, value, TransactionCodeValidation);  
            }
        }

        /// <summary>
        /// Blocks changing an already defined code during an update: with a stored "ABC" and change
        /// type Update, a new value "XYZ" records Transfer_CannotModifyTransactionIDDefined against
        /// TransactionCode and returns Error. Any other change type, an empty stored code, or an
        /// identical value returns Ok.
        /// </summary>
        protected EntityValidationStatus TransactionCodeValidation(string newValue, EntityChangeType changeType)
        {
            // The comparison is ordinal, so it is case-sensitive.
            if (changeType == EntityChangeType.Update && !string.IsNullOrEmpty(TransactionCode) && string.CompareOrdinal(newValue, TransactionCode) != 0)
            {
                AddValidationErrorInfo("TransactionCode", ERR.Transfer_CannotModifyTransactionIDDefined);
                return EntityValidationStatus.Error;
            }
            return EntityValidationStatus.Ok;
        }

        [TableBinding("PAYMENT", "PAYMENT_CODE")]
        [PropertyCategory(Category.Header)]
        public string TransactionNumber
        {
            get 
            {
                return m_transactionNumber; 
            }
            set 
            {
                SetPropertyValue ("TransactionNumber", ref m_transactionNumber, value);
                // The same number is written into the PAYMENT_SEALING key field, so the sealing
                // row key follows every change of TransactionNumber.
                SetPropertyValue("PaymentCode_Key", ref m_paymentCode_Key, value);
            }
        }

        [TableBinding("PAYMENT", "REFERENCE")]
        [PropertyCategory(Category.Header)]
        public string Reference
        {
            get 
            { 
                return m_reference; 
            }
            set 
            { 
                SetToUpperPropertyValue("Reference", ref m_reference, value);  
            }
        }

        [PropertyCategory(Category.Header)]
        [TableBinding("PAYMENT", "LINK_NUMBER")]
        public string LinkNumber
        {
            get { return m_linkNumber; }
            set { SetPropertyValue("LinkNumber", ref m_linkNumber, value); }
        }

        [ConvertableTableBinding("PAYMENT", "STATUS", typeof(TransferStatusPropertyConverter))]
        [PropertyCategory(Category.Header)]
        public TransferStatus Status
        {
            get { return m_status; }
            set { SetPropertyValue("Status", ref m_status, value); }
        }

        [PropertyValidation(true, Notification.Validation_Mandatory)]
        [TableBinding("PAYMENT", "CMP_CODE")]
        [PropertyCategory(Category.Parties)]
        public string CompanyCode
        {
            // CompanyCode is the payer code; PayerCodeEntity and the Payer properties below key on
            // it.
            get { return m_payerCode; }
            set { SetToUpperPropertyValue("CompanyCode", ref m_payerCode, value); }
        }

        [TableBinding("PAYMENT", "ACC_CODE")]
        [PropertyValidation(true, Notification.Validation_Mandatory)]
        [PropertyCategory(Category.Parties)]
        public string DebitAccount
        {
            get { return m_debitAccount; }
            set 
            {
                // The raw incoming value is compared with the stored upper-cased one, so the
                // caches are dropped on any ordinal difference. Example: stored "AB12", assigned
                // "ab12", cache cleared even though the stored code stays "AB12".
                if (string.CompareOrdinal(m_debitAccount,value) != 0)
                {
                    m_DebitAccountEntity = null;
                    m_DebitAccountBranchCountry = null;                    
                }
                SetToUpperPropertyValue("DebitAccount", ref m_debitAccount, value); 
            }
        }

        [PropertyCategory(Category.Parties)]
        [TableBinding("PAYMENT", "R_ACCOUNT_ID")]
        public int? DebitAccountID
        {
            get { return m_debitAccountID; }
            set 
            { 
                // Any change of the nullable ID, including to or from null, invalidates the
                // derived default ID.
                if (value != m_debitAccountID)
                    m_DefaultDebitAccountID = null;

                SetPropertyValue("DebitAccountID", ref m_debitAccountID, value); 
            }
        }

        /// <summary>
        /// Resolved on first read through AccountIDManagerBank when DebitAccountID has a value; it
        /// stays null while DebitAccountID is null, and a null lookup result is retried on the next
        /// read.
        /// </summary>
        protected int? DefaultDebitAccountID
        {
            get
            {
                if (!m_DefaultDebitAccountID.HasValue)
                {
                    if (DebitAccountID.HasValue)
                        m_DefaultDebitAccountID = AccountIDManagerBank.Instance.GetIDByItemID(DebitAccountID.HasValue ? DebitAccountID.Value : default(int));
                }
                return m_DefaultDebitAccountID; 
            }
        }

        [TableBinding("PAYMENT", "AMOUNT")]
        [PropertyValidation(true, Notification.Validation_AmountBetweenMinMax, 14, 2)]
        [PropertyCategory(Category.TransferProperties)]
        [PropertyValidation(true, Notification.Validation_PositiveValue)]
        [PropertyValidation(true, Notification.Validation_MinValue)]
        public decimal Amount
        {
            get { return m_transactionAmount; }
            set { SetPropertyValue("Amount", ref m_transactionAmount, value); }
        }

        [TableBinding("PAYMENT", "CUR_CODE")]
        [PropertyValidation(true, Notification.Validation_Mandatory)]
        [PropertyCategory(Category.TransferProperties)]
        public string CurrencyCode
        {
            get { return m_currencyCode; }
            set
            {
                if (string.CompareOrdinal(m_currencyCode, value) != 0)
                {
                    m_CurrencyCodeEntity = null;
                }
                SetToUpperPropertyValue("CurrencyCode", ref m_currencyCode, value);
            }
        }

        /// <summary>
        /// Virtual and not table-bound here; the setter stores the output of GetRate, so the value
        /// read back can differ from the value assigned.
        /// </summary>
        public virtual decimal Rate
        {
            get { return m_rate; }
            set { SetRateValue(value); }
        }

        [PropertyCategory(Category.TransferProperties)]
        [TableBinding("PAYMENT", "BOOK_DATE")]
        public DateTime TransactionDate
        {
            get { return m_transactionDate; }
            set { SetPropertyValue("TransactionDate", ref m_transactionDate, value); }
        }

        [TableBinding("PAYMENT", "SELL_BY_DATE")]
        [PropertyCategory(Category.TransferProperties)]
        public DateTime ValueDate
        {
            get { return m_valueDate; }
            set { SetPropertyValue("ValueDate", ref m_valueDate, value); }
        }

        [TableBinding("PAYMENT", "PURPOSE_LINE4", "Line4")]
        [TableBinding("PAYMENT", "PURPOSE_LINE1", "Line1")]
        [TableBinding("PAYMENT", "PURPOSE_LINE2", "Line2")]
        [TableBinding("PAYMENT", "PURPOSE_LINE3", "Line3")]
        [PropertyCategory(Category.TransferProperties)]
        [PropertyValidation(true, Notification.Validation_Length, "Line1", 35)]
        [PropertyValidation(true, Notification.Validation_Length, "Line2", 35)]
        [PropertyValidation(true, Notification.Validation_Length, "Line3", 35)]
        [PropertyValidation(true, Notification.Validation_Length, "Line4", 35)]
        public StringLines4 Reasons
        {
            get
            {
                if (m_reasons == null)
                {
                    m_reasons = new StringLines4(this);
                }
                return m_reasons;
            }
        }

        [PropertyCategory(Category.TransferProperties)]
        [TableBinding("PAYMENT", "BUDGET_CODE")]
        public string BudgetCode
        {
            get { return m_budgetCode; }
            set { SetToUpperPropertyValue("BudgetCode", ref m_budgetCode, value); }
        }

        [PropertyCategory(Category.Detail)]
        [TableBinding("PAYMENT", "COUNTRY_CODE")]
        public string CountryCode
        {
            get { return m_countryCode; }
            set { SetToUpperPropertyValue("CountryCode", ref m_countryCode, value); }
        }

        [TableBinding("PAYMENT", "ECO_CODE")]
        [PropertyCategory(Category.Detail)]
        public string EconomicCode
        {
            get { return m_economicCode; }
            set { SetToUpperPropertyValue("EconomicCode", ref m_economicCode, value); }
        }

        [PropertyCategory(Category.AdditionalInfo)]
        [TableBinding("PAYMENT", "VARIOUS_LINE1", "Line1")]
        [TableBinding("PAYMENT", "VARIOUS_LINE2", "Line2")]
        [PropertyValidation(true, Notification.Validation_Length, "Line1", 70)]
        [PropertyValidation(true, Notification.Validation_Length, "Line2", 70)]
        public StringLines2 FreeText
        {
            get
            {
                if (m_freeText == null)
                {
                    m_freeText = new StringLines2(this);
                }
                return m_freeText;
            }
        }

        #region BackOfiice
        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "CREATION_DATE", "Date")]
        [TableBinding("PAYMENT", "CREATION_USER_ID", "UserID")]
        public BackOfficeEntity Creation
        {
            get 
            {
                if (m_creation==null)
                {
                    m_creation = new BackOfficeEntity(this);
                }
                return m_creation; 
            }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "UPDATE_DATE", "Date")]
        [TableBinding("PAYMENT", "UPDATE_USER_ID", "UserID")]
        public BackOfficeEntity Update
        {
            get 
            {
                if (m_update == null)
                {
                    // Date is set to the database null date so an entity that was never updated
                    // carries no update time.
                    m_update = new BackOfficeEntity(this) { Date = Database.DATETIME_DEF_VALUE_FOR_DBNULL };
                }
                return m_update; 
            }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "VALIDATION_DATE", "Date")]
        [TableBinding("PAYMENT", "VALIDATION_USER_ID", "UserID")]
        public BackOfficeEntity Validation
        {
            get 
            { 
                if (m_validation == null)
                {
                    m_validation = new BackOfficeEntity(this) { Date = Database.DATETIME_DEF_VALUE_FOR_DBNULL};
                }
                return m_validation; 
            }
        }

        [TableBinding("PAYMENT", "PERMISSION_DATE", "Date")]
        [TableBinding("PAYMENT", "PERMISSION_USER_ID", "UserID")]
        [PropertyCategory(Category.BackOffice)]
        public BackOfficeEntity Permission
        {
            get 
            {
                if (m_permission == null)
                {
                    m_permission = new BackOfficeEntity(this) { Date = Database.DATETIME_DEF_VALUE_FOR_DBNULL};
                }
                return m_permission; 
            }
        }

        [TableBinding("PAYMENT", "PREPARATION_DATE", "Date")]
        [TableBinding("PAYMENT", "PREPARATION_USER_ID", "UserID")]
        [PropertyCategory(Category.BackOffice)]
        public BackOfficeEntity Preparation
        {
            get 
            {
                if (m_preparation == null)
                {
                    m_preparation = new BackOfficeEntity(this) { Date = Database.DATETIME_DEF_VALUE_FOR_DBNULL};
                }
                return m_preparation; 
            }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "DELIVERY_DATE", "Date")]
        [TableBinding("PAYMENT", "DELIVERY_USER_ID", "UserID")]
        public BackOfficeEntity Delivery
        {
            get 
            {
                if (m_delivery == null)
                {
                    m_delivery = new BackOfficeEntity(this) { Date = Database.DATETIME_DEF_VALUE_FOR_DBNULL};
                }
                return m_delivery;
            }
        }

        [PropertyCategory(Category.BackOffice)]
        [PropertyValidation(true, Notification.Validation_Length, "Text", 35)]
        [ConvertableTableBinding("PAYMENT", "ORIGIN", typeof(TransferSourceTypePropertyConverter), "Type")]
        [TableBinding("PAYMENT", "ORIGIN_TEXT", "Text")]
        public TransferSource Source
        {
            get
            {
                if (m_source == null)
                {
                    m_source=new TransferSource(this);
                }
                return m_source; 
            }
        }

        [ConvertableTableBinding("PAYMENT", "TICKET_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(Category.BackOffice)]
        public bool TicketFlag
        {
            get { return m_ticketFlag; }
            set { SetPropertyValue("TicketFlag", ref m_ticketFlag, value); }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "SIGNING_DATE")]
        public DateTime SigningDate
        {
            get { return m_signingDate; }
            set { SetPropertyValue("SigningDate", ref m_signingDate, value); }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "SENDING_DATE")]
        public DateTime SendingDate
        {
            get { return m_sendingDate; }
            set { SetPropertyValue("SendingDate", ref m_sendingDate, value); }
        }

        [PropertyCategory(Category.BackOffice)]
        [TableBinding("PAYMENT", "PAYMENT_DATE")]
        public DateTime PaymentDate
        {
            get { return m_paymentDate; }
            set { SetPropertyValue("PaymentDate", ref m_paymentDate, value); }
        }
        #endregion

        #region Cash
        [TableBinding("PAYMENT", "SITE_NUMBER")]
        public short SiteNumber
        {
            get { return m_siteNumber; }
            set 
            {
                // The site number is copied into the PAYMENT_SEALING key field as well, keeping
                // both tables on the same site.
                SetPropertyValue("SiteNumber", ref m_siteNumber, value);
                SetPropertyValue("SiteNumber_Key", ref m_siteNumber_Key, value);
            }
        }

        [ConvertableTableBinding("PAYMENT", "TYPE", typeof(TransactionCategoriesPropertyConverter))]
        public TransactionCategories TransactionCategory
        {
            get { return m_transactionCategory; }
            set { SetPropertyValue("TransactionCategory", ref m_transactionCategory, value); }
        }

        [ConvertableTableBinding("PAYMENT", "CASH_FLAG", typeof(BoolPropertyConverter))]
        public bool CashFlag
        {
            get { return m_cashFlag; }
            set { SetPropertyValue("CashFlag", ref m_cashFlag, value); }
        }

        [TableBinding("PAYMENT", "PAYMENT_ID")]
        public int PaymentID
        {
            get { return m_paymentID; }
            set { SetPropertyValue("PaymentID", ref m_paymentID, value); }
        }
        #endregion

        #region WorkFlow
        [TableBinding("PAYMENT", "CORRESPONDENCE", "Correspondence")]
        [TableBinding("PAYMENT", "FORMAT_CODE", "FormatType")]
        [ConvertableTableBinding("PAYMENT", "ADJUST_FLAG", typeof(BoolPropertyConverter), "AdjustFlag")]
        [TableBinding("PAYMENT", "REGIME_CODE", "RegimeType")]
        [TableBinding("PAYMENT", "PROTOCOL_CODE", "ProtocolType")]
        public PaymentProfileInfo ProfileInfo
        {
            get 
            {
                if (m_profileInfo == null)
                {
                    m_profileInfo = new PaymentProfileInfo(this);
                }
                return m_profileInfo; 
            }
        }
        #endregion

        [TableBinding("PAYMENT", "RANK")]
        public short Rank
        {
            get { return m_rank; }
            set { SetPropertyValue("Rank", ref m_rank, value); }
        }

        [TableBinding("PAYMENT", "DEPOSIT_CODE")]
        public string RemittanceNumber
        {
            get { return m_remittanceNumber; }
            set { SetToUpperPropertyValue("RemittanceNumber", ref m_remittanceNumber, value); }
        }

        public bool WithTP
        {
            get { return mWithTP; }
            set { mWithTP = value; }
        }

        [TableBinding("PAYMENT", "DEP_SITE_NUMBER")]
        public short RemittanceSiteNumber
        {
            get { return m_remittanceSiteNumber; }
            set { SetPropertyValue("RemittanceSiteNumber", ref m_remittanceSiteNumber, value); }
        }

        [ConvertableTableBinding("PAYMENT", "EXPORTED", typeof(BoolPropertyConverter))]
        public bool ExportedFlag
        {
            get { return m_exportedFlag; }
            set { SetPropertyValue("ExportedFlag", ref m_exportedFlag, value); }
        }

        /// <summary>
        /// Created empty on first read with no owner; setting it to null makes the next read create
        /// a fresh empty instance.
        /// </summary>
        public SEPAaddInfo SEPAaddInfo
        {
            get
            {
                if (m_SEPAaddInfo == null)
                {
                    m_SEPAaddInfo = new SEPAaddInfo();
                }
                return m_SEPAaddInfo;
            }
            set { m_SEPAaddInfo = value; }
        }
        /// <summary>
        /// Upper-cases non-empty input without change notification; null and empty are stored as
        /// given.
        /// </summary>
        public string DebitAccountIDvalue
        {
            get { return m_DebitAccountIDvalue; }
            set
            {
                if (!string.IsNullOrEmpty(value))
                    value = value.ToUpper();
                m_DebitAccountIDvalue = value;
            }
        }
        public BafItemType DebitAccountIDtype
        {
            get { return m_DebitAccountIDtype; }
            set { m_DebitAccountIDtype = value; }
        }
        public BankAccountEntity DebitAccountEntity
        {
            get
            {
                return GetDebitAccountEntity();
            }
        }
        /// <summary>
        /// Looks the account up only while the cache is empty, so a missing account is looked up
        /// again on every read. For the two operating entry categories the global SecurityManager
        /// feature is switched to ReadExternalTd for the lookup; the finally block restores the
        /// previous feature even if GetInstance throws.
        /// </summary>
        protected virtual BankAccountEntity GetDebitAccountEntity()
        {
            if (m_DebitAccountEntity == null)
            {
                SecurityFeature dbKeySecurityFeature = SecurityManager.Instance.SecurityFeature;
                try
                {
                    if (TransactionCategory == TransactionCategories.OperatingEntryTakeOut || TransactionCategory == TransactionCategories.OperatingEntryPutOn)
                    {
                        SecurityManager.Instance.SecurityFeature = SecurityFeature.ReadExternalTd;
                    }
                    m_DebitAccountEntity = BankAccountManager.Instance.GetInstance(DebitAccount, true);
                }
                finally
                {
                    SecurityManager.Instance.SecurityFeature = dbKeySecurityFeature;
                }
            }
            return m_DebitAccountEntity;
        }
        /// <summary>
        /// Returns an empty string, not null, when there is no account; GetRate treats empty and
        /// null alike and then returns 1.
        /// </summary>
        public string DebitAccountCurrencyCode
        {
            get
            {
                if (DebitAccountEntity != null)
                {
                    return DebitAccountEntity.CurrencyCode;
                }
                return string.Empty;
            }
        }
        public string DebitAccountCompanyCode
        {
            get
            {
                if (DebitAccountEntity != null)
                {
                    return DebitAccountEntity.CompanyCode;
                }
                return null;
            }
        }
        public string DebitAccountBranchCode
        {
            get
            {
                if (DebitAccountEntity != null)
                {
                    return DebitAccountEntity.BranchCode;
                }
                return null;
            }
        }
        /// <summary>
        /// Cached until the DebitAccount setter clears it; if the branch is not found the field
        /// stays null and the lookup runs again on the next read.
        /// </summary>
        public string DebitAccountBranchCountry
        {
            get
            {
                if (string.IsNullOrEmpty(m_DebitAccountBranchCountry) && DebitAccountEntity != null)
                {
                    Branch acctBranch = BranchManager.Instance.GetInstance(DebitAccountEntity.BranchCode, true);
                    m_DebitAccountBranchCountry = acctBranch != null ? acctBranch.Address.CountryCode : null;
                }
                return m_DebitAccountBranchCountry;
            }
        }
        public string DebitAccountCountryCode
        {
            get
            {
                if (DebitAccountEntity!=null)
                {
                    return DebitAccountEntity.CountryCode;
                }
                return null;
            }
        }
        public string DebitAccountBICCode
        {
            get
            {
                if (DebitAccountEntity!=null)
                {
                    return DebitAccountEntity.BICCode;
                }
                return null;
            }
        }
        /// <summary>
        /// The getter builds a new lookup value on every call from the current ID (0 when null),
        /// account code, identifier type and the Headquarters owner, adds the default format ID for
        /// the account country when one exists, and returns its string form. The setter parses such
        /// a string and assigns DebitAccountID, which resets DefaultDebitAccountID, and
        /// DebitAccountIDtype; empty input is ignored.
        /// </summary>
        public string DebitAccountLookupValue
        {
            get
            {
                AccountIDLookupValues value = new AccountIDLookupValues();
                value.AccId= DebitAccountID != null ? DebitAccountID.Value : default(int);
                value.Account = DebitAccount;
                value.bafItemType = DebitAccountIDtype;
                value.Owner = AccountIDOwner.Headquarters;
                if (DebitAccountEntity!=null)
                {
                    BAFormat format = BafManager.Instance.GetFormatDefaultForCountry(DebitAccountEntity.CountryCode);
                    if (format!=null)
                    {
                        value.BafId = format.ID;
                    }
                }
                // Overwritten on every read, so the string stored by the setter is replaced by a
                // freshly built one.
                m_DebitAccountLookupValue = value.ToString();
                return m_DebitAccountLookupValue;
            }
            set
            {
                if (string.IsNullOrEmpty(value))
                    return;
                AccountIDLookupValues values = AccountIDLookupValues.GetLookupValue(value);
                DebitAccountID = values.AccId;
                DebitAccountIDtype = values.bafItemType;
                m_DebitAccountLookupValue = value;
            }
        }
        /// <summary>
        /// Fetched once per currency code; the CurrencyCode setter clears the cache when the code
        /// changes.
        /// </summary>
        public Currency CurrencyCodeEntity
        {
            get 
            {
                if (m_CurrencyCodeEntity == null)
                {
                    m_CurrencyCodeEntity = CurrencyManager.Instance.GetInstance(this.CurrencyCode, true);
                }
                return m_CurrencyCodeEntity;
            }
        }
        /// <summary>
        /// Falls back to 0 decimal places when the currency cannot be resolved.
        /// </summary>
        public int CurrencyDecimalPlaces
        {
            get
            {
                if (CurrencyCodeEntity != null)
                {
                    return CurrencyCodeEntity.DecimalPlaces;
                }
                return 0;
            }
        }
        public string CurrencyCalendarCode
        {
            get
            {
                if (CurrencyCodeEntity != null)
                {
                    return CurrencyCodeEntity.CalendarCode;
                }
                return null;
            }
        }
        /// <summary>
        /// Fetches again only when the code is non-empty and differs from the one last loaded;
        /// while the code is null or empty no lookup runs and the cached entity, possibly null, is
        /// returned.
        /// </summary>
        protected Branch IssuingBranchEntity
        {
            get
            {
                if (!string.IsNullOrEmpty(m_issuingBranch) && (oldIssuingBranch == null || string.CompareOrdinal(oldIssuingBranch, m_issuingBranch) != 0))
                {
                    m_IssuingBranchEntity = BranchManager.Instance.GetInstance(m_issuingBranch, true);
                    oldIssuingBranch = m_issuingBranch;
                }
                return m_IssuingBranchEntity;
            }
        }
        public string BranchBicCode
        {
            get
            {
                if (IssuingBranchEntity != null)
                {
                    return IssuingBranchEntity.BicCode;
                }
                return null;
            }
        }
        public string BranchCountryCode
        {
            get
            {
                if (IssuingBranchEntity != null && IssuingBranchEntity.Address != null)
                {
                    return IssuingBranchEntity.Address.CountryCode;
                }
                return null;
            }
        }
        /// <summary>
        /// Once a non-empty code is cached it is returned without consulting the branch again, and
        /// nothing in this class clears it.
        /// </summary>
        public string BranchCountryCurrencyCode
        {
            get
            {
                if (!string.IsNullOrEmpty(creditAccountBranchCountryCurrencyCode))
                {
                    return creditAccountBranchCountryCurrencyCode;
                }
                if (!string.IsNullOrEmpty(BranchCountryCode))
                {
                    Country country = CountryManager.Instance.GetInstance(BranchCountryCode, true);
                    if (country != null)
                    {
                        Currency currency = CurrencyManager.Instance.GetInstance(country.CurrencyCode, true);
                        if (currency != null)
                        {
                            // The in/out type is stored only here, so
                            // BranchCountryCurrencyInOutType holds its default until this getter
                            // has resolved a currency.
                            creditAccountBranchCountryCurrencyInOutType = currency.InOutType;
                        }
                        creditAccountBranchCountryCurrencyCode = country.CurrencyCode;
                        return creditAccountBranchCountryCurrencyCode;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Meaningful only after BranchCountryCurrencyCode has been read and found both country and
        /// currency.
        /// </summary>
        public CurruncyType BranchCountryCurrencyInOutType
        {
            get
            {
                return creditAccountBranchCountryCurrencyInOutType;
            }
        }
        /// <summary>
        /// Reloads the company only when the applicant code differs ordinally from the code last
        /// loaded; a null code skips the lookup and returns the cached entity.
        /// </summary>
        protected Company ApplicantCodeEntity
        {
            get
            {
                if (m_applicantCode != null && (old_ApplicantCode == null || string.CompareOrdinal(old_ApplicantCode, m_applicantCode) != 0))
                {
                    m_ApplicantCodeEntity = CompanyManager.Instance.GetInstance(m_applicantCode, true);
                    old_ApplicantCode = m_applicantCode;
                }
                return m_ApplicantCodeEntity;
            }
        }
        public string ApplicantDescription
        {
            get
            {
                if (ApplicantCodeEntity != null)
                {
                    return ApplicantCodeEntity.Description;
                }
                return null;
            }
        }
        public bool ApplicantIsInterchangeIssuer
        {
            get
            {
                return ApplicantCodeEntity != null && ApplicantCodeEntity.IsInterchangeIssuer;
            }
        }
        /// <summary>
        /// Same caching rule as ApplicantCodeEntity, keyed on m_cmpPayeeCode and old_CmpPayeeCode.
        /// </summary>
        protected Company CmpPayeeCodeEntity
        {
            get
            {
                if (m_cmpPayeeCode != null && (old_CmpPayeeCode == null || string.CompareOrdinal(old_CmpPayeeCode, m_cmpPayeeCode) != 0))
                {
                    m_CmpPayeeCodeEntity = CompanyManager.Instance.GetInstance(m_cmpPayeeCode, true);
                    old_CmpPayeeCode = m_cmpPayeeCode;
                }
                return m_CmpPayeeCodeEntity;
            }
        }
        public bool CmpPayeeIsNonResident
        {
            get
            {
                return CmpPayeeCodeEntity != null && CmpPayeeCodeEntity.IsNonResident;
            }
        }
        /// <summary>
        /// Returns an empty string rather than null when the payee company is not found.
        /// </summary>
        public string CmpPayeeCountryCode
        {
            get
            {
                if (CmpPayeeCodeEntity!=null)
                {
                    return CmpPayeeCodeEntity.Address.CountryCode;
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Keyed on CompanyCode, so changing the payer code triggers a fresh lookup on the next
        /// read.
        /// </summary>
        protected Company PayerCodeEntity
        {
            get
            {
                if (CompanyCode != null && (old_PayerCode == null || string.CompareOrdinal(old_PayerCode, CompanyCode) != 0))
                {
                    m_PayerCodeEntity = CompanyManager.Instance.GetInstance(CompanyCode, true);
                    old_PayerCode = CompanyCode;
                }
                return m_PayerCodeEntity;
            }
        }
        public string PayerDescription
        {
            get
            {
                if (PayerCodeEntity != null)
                {
                    return PayerCodeEntity.Description;
                }
                return null;
            }
        }
        public bool PayerIsNonResident
        {
            get
            {
                return PayerCodeEntity != null && PayerCodeEntity.IsNonResident;
            }
        }
        /// <summary>
        /// Taken from the debit bank account, not from the payer company.
        /// </summary>
        public string PayerBICCode
        {
            get 
            {
                if (DebitAccountEntity != null)
                {
                    return DebitAccountEntity.BICCode;
                }
                return null;
            }
        }
        public string PayerCountryCode
        {
            get 
            {
                if (PayerCodeEntity != null && PayerCodeEntity.Address != null)
                {
                    return PayerCodeEntity.Address.CountryCode;
                }
                return null;
            }
        }
        /// <summary>
        /// Not cached: every read queries AccountIDManagerBank with DebitAccountID, or 0 when it is
        /// null, and returns null if no record is found.
        /// </summary>
        public string PayerAccountBranchCountry
        {
            get
            {
                AccountIDBank accountIDBank = AccountIDManagerBank.Instance.GetAccountIDByInstance(DebitAccountID.HasValue ? DebitAccountID.Value : default(int));
                if (accountIDBank == null) return null;
                return accountIDBank.CountryCode;
            }
        }
        public bool PayerIsInterchangeIssuer
        {
            get
            {
                return PayerCodeEntity != null && PayerCodeEntity.IsInterchangeIssuer;
            }
        }

        [TableBinding("PAYMENT", "CASH_ACC")]
        [PropertyCategory(Category.Parties)]
        public string CmpPayeeAccount
        {
            get { return m_cmpPayeeAccount; }
            set
            {
                // As with DebitAccount, the raw value is compared before upper-casing, and any
                // ordinal difference drops the cached account.
                if (string.CompareOrdinal(m_cmpPayeeAccount, value) != 0)
                {
                    m_CmpPayeeAccountEntity = null;
                }
                SetToUpperPropertyValue("CmpPayeeAccount", ref m_cmpPayeeAccount, value);
            }
        }
        public BankAccountEntity CmpPayeeAccountEntity
        {
            get
            {
                return GetCmpPayeeAccountEntity();
            }
        }
        /// <summary>
        /// Same caching and save-and-restore of the SecurityManager feature as
        /// GetDebitAccountEntity, except that the two operating entry categories switch to
        /// CreateExternalTd for this lookup.
        /// </summary>
        protected virtual BankAccountEntity GetCmpPayeeAccountEntity()
        {
            if (m_CmpPayeeAccountEntity == null)
            {
                SecurityFeature dbKeySecurityFeature = SecurityManager.Instance.SecurityFeature;
                try
                {
                    if (TransactionCategory == TransactionCategories.OperatingEntryTakeOut || TransactionCategory == TransactionCategories.OperatingEntryPutOn)
                    {
                        SecurityManager.Instance.SecurityFeature = SecurityFeature.CreateExternalTd;
                    }
                    m_CmpPayeeAccountEntity = BankAccountManager.Instance.GetInstance(CmpPayeeAccount, true);
                }
                finally
                {
                    SecurityManager.Instance.SecurityFeature = dbKeySecurityFeature;
                }
            }
            return m_CmpPayeeAccountEntity;
        }
        /// <summary>
        /// Asks CurrencyConverter to convert Amount from CurrencyCode to the debit account currency
        /// at TransactionDate and keeps only the rate it returns through the ref argument; the two
        /// currency arguments set only the scaling. Example: a converter rate of 1.1 with quotation
        /// units 2 and 0 gives 1.1 × 10^2 = 110.
        /// </summary>
        public decimal GetSystemRate(Currency refCurrency, Currency countedCurrency)
        {
            double rate = 0;
            CurrencyConverter.Instance.GetConvertedAmount(Amount, CurrencyCode, DebitAccountCurrencyCode, TransactionDate, 0, 0, ref rate);
            rate *= Math.Pow(10, refCurrency.QuotationUnit - countedCurrency.QuotationUnit);
            // The double rate is cast to decimal only after scaling.
            return (decimal)rate;
        }
        /// <summary>
        /// Returns 1 when there is no currency or debit account, the debit account currency is
        /// unknown, an international entity's amount is not in the transaction currency, both
        /// currencies are equal, or either currency cannot be resolved. Otherwise it uses the
        /// system rate or the supplied value, as decided below.
        /// </summary>
        public decimal GetRate(decimal value)
        {
            if (string.IsNullOrEmpty(CurrencyCode) ||
               string.IsNullOrEmpty(DebitAccount))
            {
                return 1;
            }
            if (string.IsNullOrEmpty(this.DebitAccountCurrencyCode))
            {
                return 1;
            }
            IInternationalBaseEntity xInternationalBaseEntity = this as IInternationalBaseEntity;
            if (xInternationalBaseEntity != null && !xInternationalBaseEntity.AmountInTransactionCurrencyFlag)
            {
                return 1;
            }
            if (string.CompareOrdinal(DebitAccountCurrencyCode, CurrencyCode) == 0)
            {
                return 1;
            }
            Currency creditCurrency = CurrencyManager.Instance.GetCurrencyEntity(DebitAccountCurrencyCode);
            if (creditCurrency == null || CurrencyCodeEntity == null)
            {
                return 1;
            }
            Currency refCurrency = TransferService.GetReferenceCurrency(CurrencyCodeEntity, creditCurrency);
            // The counted currency is the side that is not the reference. Example: if the
            // reference is the debit account currency, the counted currency is the transaction
            // currency, and the next test then checks only the transaction currency's in/out type.
            Currency countedCurrency = string.CompareOrdinal(refCurrency.Code, CurrencyCode) == 0
                ? creditCurrency
                : CurrencyCodeEntity;
            // When both the transaction currency and the counted currency are OutOfCurrency2, the
            // supplied value is ignored and the system rate is always used.
            if (CurrencyCodeEntity.InOutType == CurruncyType.OutOfCurrency2 && countedCurrency.InOutType == CurruncyType.OutOfCurrency2)
            {
                return GetSystemRate(refCurrency, countedCurrency);
            }
            else
            {
            // A supplied 0 means no rate was given, so the system rate is computed; any other
            // value is returned unchanged.
            if (value == 0)
            {
                return GetSystemRate(refCurrency, countedCurrency);
            }
            else
            {
                return value;
            }
            }
        }
        /// <summary>
        /// The only path the Rate setter uses, so every assigned rate is normalised by GetRate
        /// before it is stored and notified.
        /// </summary>
        protected void SetRateValue(decimal value)
        {
            value=GetRate(value);
            SetPropertyValue("Rate", ref m_rate, value);
        }
        public override IProfileInfo SetupProfileInfo
        {
            get
            {
                // Once the payment has a status above Undefined, its own ProfileInfo is used;
                // before that the base class supplies the profile, and the cast yields null if it
                // is not a PaymentProfileInfo.
                if (Status > TransferStatus.Undefined)
                {
                    m_SetupInfo = ProfileInfo;
                }
                else
                {
                    m_SetupInfo = base.SetupProfileInfo as PaymentProfileInfo;
                }
                return m_SetupInfo;
            }
        }
        public override void SetValidationStatus(IBaseTransferEntity entity)
        {
            // Reading SetupProfileInfo here also refreshes m_SetupInfo, which the copy below
            // relies on. Without a profile, or for branch negotiated check issuance, the status is
            // reset to Undefined instead.
            if (SetupProfileInfo!=null && TransactionCategory!=TransactionCategories.BranchNegotiatedCheckIssuance )
            {
                base.SetValidationStatus(entity);
                if (TransactionCategory != TransactionCategories.BranchNegotiatedCheckIssuance)
                {
                    // m_SetupInfo was captured before the base call; if the status was already
                    // above Undefined it is ProfileInfo itself and these copies leave the values
                    // unchanged.
                    ProfileInfo.AdjustFlag = m_SetupInfo.AdjustFlag;
                    ProfileInfo.FormatType = m_SetupInfo.FormatType;
                    ProfileInfo.Correspondence = m_SetupInfo.Correspondence;
                    ProfileInfo.ProtocolType = m_SetupInfo.ProtocolType;
                    ProfileInfo.RegimeType = m_SetupInfo.RegimeType;
                }
            }
            else
            {
                Status = TransferStatus.Undefined;
            }
        }
        #region Sealing
        private short m_siteNumber_Key;
        private string m_paymentCode_Key;
        private string m_sealing_Key;

        /// <summary>
        /// Protected key mirror of SiteNumber for PAYMENT_SEALING; it is written by the SiteNumber
        /// setter and raises no notification of its own.
        /// </summary>
        [TableBinding("PAYMENT_SEALING", "SITE_NUMBER")]
        protected short SiteNumber_Key
        {
            get { return m_siteNumber_Key; }
            set { m_siteNumber_Key = value; }
        }

        /// <summary>
        /// Key mirror of TransactionNumber; this setter upper-cases non-empty values.
        /// </summary>
        [TableBinding("PAYMENT_SEALING", "PAYMENT_CODE")]
        protected string PaymentCode_Key
        {
            get { return m_paymentCode_Key; }
            set 
            {
                if (!string.IsNullOrEmpty(value))
                    value = value.ToUpper();
                m_paymentCode_Key = value;
            }
        }
        
        [TableBinding("PAYMENT_SEALING", "SEALING_KEY")]
        public string Sealing_Key
        {
            get { return m_sealing_Key; }
            set { m_sealing_Key = value; }
        }
        /// <summary>
        /// Generates a key from the given input and compares it ordinally with the stored
        /// Sealing_Key; a null stored key matches only a null generated key.
        /// </summary>
        public bool CheckSealingKey(ISealingKey key)
        {
            return string.CompareOrdinal(Sealing_Key, SealingKeyService.Generate(key)) == 0;
        }
        #endregion

        /// <summary>
        /// Plain flag with no table binding and no change notification.
        /// </summary>
        public bool IsImporting { get; set; }

        #region IPaymentBaseEntity Member
        /// <summary>
        /// Each of these explicit interface members only forwards to the inherited member of the
        /// same name.
        /// </summary>
        string IPaymentBaseEntity.ZU_01
        {
            get
            {
                return ZU_01;
            }
            set
            {
                ZU_01 = value;
            }
        }
        string IPaymentBaseEntity.ZU_02
        {
            get
            {
                return ZU_02;
            }
            set
            {
                ZU_02 = value;
            }
        }
        string IPaymentBaseEntity.ZU_03
        {
            get
            {
                return ZU_03;
            }
            set
            {
                ZU_03 = value;
            }
        }
        string IPaymentBaseEntity.ZU_04
        {
            get
            {
                return ZU_04;
            }
            set
            {
                ZU_04 = value;
            }
        }
        string IPaymentBaseEntity.ZU_05
        {
            get
            {
                return ZU_05;
            }
            set
            {
                ZU_05 = value;
            }
        }
        string IPaymentBaseEntity.ZU_06
        {
            get
            {
                return ZU_06;
            }
            set
            {
                ZU_06 = value;
            }
        }
        string IPaymentBaseEntity.ZU_07
        {
            get
            {
                return ZU_07;
            }
            set
            {
                ZU_07 = value;
            }
        }
        string IPaymentBaseEntity.ZU_08
        {
            get
            {
                return ZU_08;
            }
            set
            {
                ZU_08 = value;
            }
        }
        string IPaymentBaseEntity.ZU_09
        {
            get
            {
                return ZU_09;
            }
            set
            {
                ZU_09 = value;
            }
        }
        string IPaymentBaseEntity.ZU_10
        {
            get
            {
                return ZU_10;
            }
            set
            {
                ZU_10 = value;
            }
        }
        #endregion

        /// <summary>
        /// The IEntityValidation members delegate to the inherited warning and format validation
        /// members of the same names.
        /// </summary>
        void IEntityValidation.AddWarning(string propertyName)
        {
            AddWarning(propertyName);
        }

        void IEntityValidation.ClearWarnings()
        {
            ClearWarnings();
        }

        string IEntityValidation.Warnings
        {
            get { return this.Warnings; }
        }

        bool IEntityValidation.IsFormatValid()
        {
            return IsFormatValid();
        }
    }
}
