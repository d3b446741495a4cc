/*
 * Resolves who is paid in an external transfer, either a registered third party or a one-off
 * (occasional) payee, and exposes the payee's description, address, bank and account data. Most
 * payee properties branch on THPOccasionalFlag: when it is set they read the occasional entity
 * held by a lazily created helper, otherwise the third party fetched by THPPayeeCode or an account
 * entity resolved from THPPayeeAccountID, THPPayeeCode and THPPayeeCurrencyCode. A beneficiary is
 * handled the same way through its own code, flag and manager. Lookups are cached in fields, and
 * the setters for the payee code, payee account ID and beneficiary code clear one dependent cache
 * when the value changes. The profile filter parameters are rebuilt whenever the current codes and
 * account IDs no longer match the cached set, and the sealing-key members expose a fixed view
 * whose setters do nothing.
 */
#region using directives

using System;

using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;

using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;

using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.Parties;

#endregion  using directives

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// T must be a reference type implementing IBaseBaseEntity and is passed on to
    /// PaymentBaseEntity&lt;T&gt;. The ISealingKey members are implemented explicitly, so they are
    /// reachable only through that interface.
    /// </summary>
    public class PaymentExternalBaseEntity<T> : PaymentBaseEntity<T>, ISealingKey, IBaseTransferWithOccasionalTHP, ITransferWithOccasionalBeneficiary
        where T : class, IBaseBaseEntity
    {
        private int? m_thpPayeeAccountID;
        /// <summary>
        /// Cache of the default account ID derived from THPPayeeAccountID; the THPPayeeAccountID
        /// setter clears it whenever the ID changes.
        /// </summary>
        private int? m_THPPayeeDefaultAccountID;
        protected string m_thpPayeeCode;
        private string m_thpPayeeCurrencyCode;
        /// <summary>
        /// Cache of the third party found by THPPayeeCode; the THPPayeeCode setter clears it when
        /// the code changes.
        /// </summary>
        private ThirdParty m_THPPayeeCodeEntity;

        /// <summary>
        /// Only the payee account entity is disposed; the other cached objects are merely dropped,
        /// and base.Dispose runs last. Properties read afterwards rebuild their caches, so a later
        /// access to the occasional helper creates a new one.
        /// </summary>
        public override void Dispose()
        {
            m_THPPayeeCodeEntity = null;

            mTransferWithOccasionalThpHelper = null;
            if (m_THPPayeeAccountEntity != null)
            {
                m_THPPayeeAccountEntity.Dispose();
                m_THPPayeeAccountEntity = null;
            }

            beneficiaryThirdParty = null;
            occBeneficiaryManager = null;
            m_OccasionalBeneficiaryEntity = null;

            base.Dispose();
        }

        #region Third Party (payee) Related Elements
        [PropertyCategory(10), TableBinding("PAYMENT", "R_CLIENT_BANK_ID")]
        public int? THPPayeeAccountID
        {
            get { return m_thpPayeeAccountID; }
            set
            {
                // Lifted comparison on nullable ints: null against 5 differs, while null against
                // null is equal and keeps the cache.
                if (m_thpPayeeAccountID != value)
                {
                    m_THPPayeeDefaultAccountID = null;
                }
// ReSharper disable ExplicitCallerInfoArgument
                SetPropertyValue("THPPayeeAccountID", ref m_thpPayeeAccountID, value);
// ReSharper restore ExplicitCallerInfoArgument
            }
        }
        protected int? THPPayeeDefaultAccountID
        {
            get
            {
                // Filled only when empty and an account ID exists, so the ?? 0 below never yields
                // 0. With no account ID it returns null without caching, and the lookup is tried
                // again on the next read.
                if (!m_THPPayeeDefaultAccountID.HasValue)
                {
                    if (THPPayeeAccountID.HasValue)
                    {
                        m_THPPayeeDefaultAccountID = AccountIDManagerThirdParty.Instance.GetIDByItemID(THPPayeeAccountID ?? 0);
                    }
                }
                return m_THPPayeeDefaultAccountID;
            }
        }

        [TableBinding("PAYMENT", "CLIENT_CODE")]
        [PropertyCategory(10)]
        public string THPPayeeCode
        {
            get { return m_thpPayeeCode; }
            set
            {
                // String != compares values, so assigning the same code again keeps the cached
                // third party.
                if (m_thpPayeeCode != value)
                {
                    // needs to be reset because code was changed
                    m_THPPayeeCodeEntity = null;
                }
                SetToUpperPropertyValue("THPPayeeCode", ref m_thpPayeeCode, value);
            }
        }

        /// <summary>
        /// Undefined doubles as the "not computed" marker for the getter below.
        /// </summary>
        private BafItemType m_CreditAccountIDtype = BafItemType.Undefined;
        public BafItemType CreditAccountIDtype
        {
            get
            {
                // Computed on first read and then kept. If no occasional or account entity is
                // found it stays Undefined and is retried on the next read; setting Undefined
                // through the setter forces recomputation.
                if (m_CreditAccountIDtype == BafItemType.Undefined)
                {
                    if (THPOccasionalFlag)
                    {
                        if (OccasionalEntity != null)
                            m_CreditAccountIDtype = OccasionalEntity.DefaultFormatType;
                    }
                    else
                    {
                        // Loads the account entity only when none is held yet, so DefaultItemType
                        // comes from the entity already resolved.
                        SetTHPPayeeAccountEntity();
                        if (THPPayeeAccountEntity != null)
                            m_CreditAccountIDtype = THPPayeeAccountEntity.DefaultItemType;
                    }
                }
                return m_CreditAccountIDtype;
            }
            set { m_CreditAccountIDtype = value; }
        }

        [PropertyCategory(10)]
        [TableBinding("PAYMENT", "CLIENT_BANK_CUR")]
        public string THPPayeeCurrencyCode
        {
            get { return m_thpPayeeCurrencyCode; }
            set
            {
                SetToUpperPropertyValue("THPPayeeCurrencyCode", ref m_thpPayeeCurrencyCode, value);
            }
        }

        public bool IsSEPA
        {
            get
            {
                // True only when the profile's FormatType is one of the two SEPA format types;
                // without a profile it is false.
                if (SetupProfileInfo != null)
                    return SetupProfileInfo.FormatType.IsIn((int)PaymentDefinitions.PaymentSetupProfileRelatedFormatTypes.SEPA_CT,
                                                            (int)PaymentDefinitions.PaymentSetupProfileRelatedFormatTypes.SEPA_DD);
                return false;
            }
        }

        protected ThirdParty THPPayeeCodeEntity
        {
            get
            {
                // Looked up by THPPayeeCode on demand. A null result is not cached, so a code with
                // no match repeats the lookup on every read.
                if (m_THPPayeeCodeEntity == null)
                {
                    SetTHPPayeeCodeEntity(ThirdPartyManager.Instance.GetInstance(THPPayeeCode, true));
                }
                return m_THPPayeeCodeEntity;
            }
            set
            {
                SetTHPPayeeCodeEntity(value);
            }
        }

        /// <summary>
        /// Stores the entity without comparing it to THPPayeeCode, so a caller can install an
        /// entity that does not match the current code.
        /// </summary>
        public void SetTHPPayeeCodeEntity(ThirdParty thpPayeeCodeEntity)
        {
            m_THPPayeeCodeEntity = thpPayeeCodeEntity;
        }
        #endregion Third Party (payee) Related Elements

        #region Occasional Section

        private TransferWithOccasionalTHPHelper mTransferWithOccasionalThpHelper;
        /// <summary>
        /// Created on first access with this transfer passed in, so every occasional member below
        /// shares one helper until Dispose clears it.
        /// </summary>
        private TransferWithOccasionalTHPHelper TransferWithOccasionalThpHelper
        {
            get
            {
                return mTransferWithOccasionalThpHelper ??
                       (mTransferWithOccasionalThpHelper =
                        new TransferWithOccasionalTHPHelper(
                        this));
            }
        }

        public OccasionalThirdPartyManager OccasionalManager
        {
            get { return TransferWithOccasionalThpHelper.OccasionalTHPManager; }
        }

        public OccasionalThirdParty OccasionalEntity
        {
            get { return TransferWithOccasionalThpHelper.OccasionalEntity; }
        }

        public void SetOccasionalEntity(OccasionalThirdParty occasionalPayeeEntity)
        {
            TransferWithOccasionalThpHelper.SetOccasionalPayeeEntity(occasionalPayeeEntity);
        }

        public TransactionCategories OccasionalTransferCategory
        {
            // Fixed value; occasional payees of this class are always filed under
            // ExternalTransfer.
            get { return TransactionCategories.ExternalTransfer; }
        }

        public String PayeeDescription 
        {
            get
            {
                // The flag alone chooses the source: when it is set and no occasional entity
                // exists the result is null, with no fallback to the registered third party. The
                // Payee* properties below follow the same pattern.
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null)
                        return OccasionalEntity.Description;
                }
                else
                {
                    if (THPPayeeCodeEntity != null)
                        return THPPayeeCodeEntity.Description;
                }
                return  null;
            }
        }

        /// <summary>
        /// The negation of the payee's ResidentFlag. Without a payee entity it returns false.
        /// </summary>
        public bool  PayeeIsNonResident
        {
            get
            {
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null)
                        return !OccasionalEntity.ResidentFlag;
                }
                else
                {
                    if (THPPayeeCodeEntity != null)
                        return !THPPayeeCodeEntity.ResidentFlag;
                }
                return false;
            }
        }

        public String PayeeBankBICCode
        {
            get
            {
                // Unlike the address properties, the registered branch reads the BIC from the
                // payee account rather than from the third party.
                if (THPOccasionalFlag)
                {
                    if (OccasionalEntity != null)
                        return OccasionalEntity.BankBICCode;
                }
                else
                {
                    var accountID = THPPayeeAccountEntity;
                    // The fallback fetch runs only for a positive account ID and is not stored in
                    // THPPayeeAccountEntity, so it is repeated on every read while no entity is
                    // held.
                    if (accountID == null && THPPayeeAccountID.HasValue && THPPayeeAccountID.GetValueOrDefault() > 0)
                        accountID = AccountIDManagerThirdParty.Instance.GetAccountIDByInstance(THPPayeeAccountID.Value);
                    if (accountID == null)
                        return null;
                    return accountID.BankBicCode;
                }
                return null;
            }
        }

        public string PayeeCountryCode
        {
            get
            {
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null && OccasionalEntity.Address != null)
                        return OccasionalEntity.Address.CountryCode;
                }
                else
                {
                    if (THPPayeeCodeEntity != null && THPPayeeCodeEntity.Address != null)
                        return THPPayeeCodeEntity.Address.CountryCode;
                }
                return null;
            }
        }
        public string PayeeAccountBranchCountry
        {
            get
            {
                // The occasional branch returns the country of the payee's bank address, not of
                // the payee's own Address.
                if (THPOccasionalFlag)
                {
                    if (OccasionalEntity != null)
                        return OccasionalEntity.BankAddress.CountryCode;
                }
                else
                {
                    if (THPPayeeAccountEntity != null)
                        return THPPayeeAccountEntity.CountryCode;
                    // A temporarily fetched account is disposed by the using block once its
                    // country is read; the call receives 0 when there is no account ID.
                    using (var accountID = AccountIDManagerThirdParty.Instance.GetAccountIDByInstance(THPPayeeAccountID ?? 0))
                    {
                        if (accountID != null)
                            return accountID.CountryCode;
                    }
                }
                return null;
            }
        }

        public String PayeeCityZip 
        {
            get
            {
                // Both the entity and its Address are null-checked before CityZip is read.
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null && OccasionalEntity.Address != null)
                        return OccasionalEntity.Address.CityZip;
                }
                else
                {
                    if (THPPayeeCodeEntity != null && THPPayeeCodeEntity.Address != null)
                        return THPPayeeCodeEntity.Address.CityZip;
                }
                return  null;
            }
        }

        public String PayeeStreetAddress1 
        {
            get
            {
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null && OccasionalEntity.Address != null)
                        return OccasionalEntity.Address.StreetAddress1;
                }
                else
                {
                    if (THPPayeeCodeEntity != null && THPPayeeCodeEntity.Address != null)
                        return THPPayeeCodeEntity.Address.StreetAddress1;
                }
                return null;
            }
        }

        public String PayeeAdditionalIdentifier 
        {
            get
            {
                // This value also feeds SetBeneficairyReference, which copies at most its first 12
                // characters.
                if(THPOccasionalFlag)
                {
                    if (OccasionalEntity != null)
                        return OccasionalEntity.AdditionalIdentifier;
                }
                else
                {
                    if (THPPayeeCodeEntity != null)
                        return THPPayeeCodeEntity.AdditionalIdentifier;
                }
                return  null;
            }
        }


        #region THPPayeeAccountEntity

        private AccountIDThirdParty m_THPPayeeAccountEntity;
        /// <summary>
        /// Plain field access; assigning here resets nothing, and SetTHPPayeeAccountEntity fills it
        /// only while it is null.
        /// </summary>
        public AccountIDThirdParty THPPayeeAccountEntity
        {
            get { return m_THPPayeeAccountEntity; }
            set { m_THPPayeeAccountEntity = value; }
        }

        public string THPPayeeAccountLookupValue
        {
            get
            {
                // Rebuilt on every read: AccId is the account ID or 0, and owner, selected item
                // type and BafId are added only when an account entity resolves. The result is
                // stored in the field, which the getter itself never reads.
                var accountIDLookup = new AccountIDLookupValues {Account = null};
                SetTHPPayeeAccountEntity();
                {
                    accountIDLookup.AccId = THPPayeeAccountID ?? 0;
                    if (THPPayeeAccountEntity != null)
                    {
                        accountIDLookup.Owner = THPPayeeAccountEntity.Owner;
                        accountIDLookup.bafItemType = THPPayeeAccountEntity.SelectedItemType;
                        accountIDLookup.BafId = THPPayeeAccountEntity.BafID;
                    }
                    m_THPPayeeAccountLookupValue = accountIDLookup.ToString();
                    return m_THPPayeeAccountLookupValue;
                }
            }
            set
            {
                // Empty input is ignored and leaves the account ID and entity untouched.
                if (String.IsNullOrEmpty(value))
                    return;
                AccountIDLookupValues accountIDLookup = AccountIDLookupValues.GetLookupValue(value);
                // Going through the property setter clears the default account ID cache when the
                // ID changes. An account entity already held is kept, and it is that entity that
                // receives the parsed item type.
                THPPayeeAccountID = accountIDLookup.AccId;
                // The account entity is loaded here if needed. The item type is set only when an
                // account entity was found.
                SetTHPPayeeAccountEntity();
                if (THPPayeeAccountEntity != null)
                    THPPayeeAccountEntity.SelectedItemType = accountIDLookup.bafItemType;
                m_THPPayeeAccountLookupValue = value;
            }
        }
        private string m_THPPayeeAccountLookupValue;
        #region TransferWithTHP Members

        /// <summary>
        /// Fills THPPayeeAccountEntity only when it is null, trying three lookups in order and
        /// stopping at the first non-null result: by default account ID, by instance with the
        /// account ID, then by owner code and currency. Example: no account ID, code ABC, currency
        /// EUR: the default ID is null so step one is skipped, step two is called with 0, and if
        /// that finds nothing the lookup by ABC and EUR runs.
        /// </summary>
        private void SetTHPPayeeAccountEntity()
        {
            if (THPPayeeAccountEntity == null)
            {
                // Lifted comparison: a null default ID compares false and skips this lookup.
                // Reading THPPayeeDefaultAccountID may itself call GetIDByItemID.
                if (THPPayeeDefaultAccountID > 0)
                    THPPayeeAccountEntity =
                        AccountIDManagerThirdParty.Instance.GetAccountID(THPPayeeDefaultAccountID ?? 0);
                if (THPPayeeAccountEntity == null)
                {
                    THPPayeeAccountEntity =
                        AccountIDManagerThirdParty.Instance.GetAccountIDByInstance(THPPayeeAccountID ?? 0);

                    if (THPPayeeAccountEntity == null)
                    {
                        // The not-found reason is filled by the call but not used afterwards.
                        AccountIDNotFoundReason nsfReason;
                        THPPayeeAccountEntity =
                            AccountIDManagerThirdParty.Instance.GetAccountIDByOwnerIDAndCourencyCode(THPPayeeCode,
                                                                                                     THPPayeeCurrencyCode,
                                                                                                     true,
                                                                                                     out nsfReason);
                    }
                }

            }
        }
        #endregion  TransferWithTHP Members

        #endregion THPPayeeAccountEntity


        public int OccasionalCreditAccountID
        {
            // Supplies the credit account for ISealingKey.CreditAccountID when the payee is
            // occasional.
            get { return TransferWithOccasionalThpHelper.OccasionalAccountId; }
        }

        /// <summary>
        /// Deletion is handled entirely by the helper, which was created with this transfer.
        /// </summary>
        public void DeleteOccasionalEntity()
        {
            TransferWithOccasionalThpHelper.DeleteOccasionalEntity();
        }

        #endregion Occasional Section



        #region Occasional Payee Elements
        #region Beneficiary Payee Elements

        private ThirdParty beneficiaryThirdParty;
        protected string m_thpBeneficiaryCode;
        protected bool m_beneficiaryTHPOccasionalFlag;
        private BeneficiaryOccasionalThirdPartyManager occBeneficiaryManager;
        private BeneficiaryOccasionalThirdParty m_OccasionalBeneficiaryEntity;

        /// <summary>
        /// Looked up by THPBeneficiaryCode whatever BeneficiaryTHPOccasionalFlag says; a null
        /// result is not cached and the lookup repeats on the next read.
        /// </summary>
        protected ThirdParty BeneficiaryThirdParty
        {
            get
            {
                if (beneficiaryThirdParty == null)
                {
                    beneficiaryThirdParty = ThirdPartyManager.Instance.GetInstance(THPBeneficiaryCode, true);
                }
                return beneficiaryThirdParty;
            }
        }

        [TableBinding("PAYMENT", "BENEFICIARY_CLIENT")]
        [PropertyCategory(10)]
        public string THPBeneficiaryCode
        {
            get { return m_thpBeneficiaryCode; }
            set
            {
                // CompareOrdinal accepts nulls: two nulls compare equal, and null against a code
                // is nonzero, which clears the cached third party.
                if(String.CompareOrdinal(m_thpBeneficiaryCode, value) != 0)
                {
                    // needs to be reset because code was changed
                    beneficiaryThirdParty = null;
                }
                SetToUpperPropertyValue("THPBeneficiaryCode", ref m_thpBeneficiaryCode, value);
            }
        }

        public bool BeneficiaryTHPOccasionalFlag
        {
            get { return m_beneficiaryTHPOccasionalFlag; }
            set
            {
// ReSharper disable ExplicitCallerInfoArgument
                SetPropertyValue("BeneficiaryTHPOccasionalFlag", ref m_beneficiaryTHPOccasionalFlag, value);
// ReSharper restore ExplicitCallerInfoArgument
            }
        }


        public BeneficiaryOccasionalThirdPartyManager OccasionalBeneficiaryManager
        {
            get
            {
                // The manager is created and initialized once, before its first use, and reused
                // for searches, saves and deletes.
                if (occBeneficiaryManager == null)
                {
                    occBeneficiaryManager = new BeneficiaryOccasionalThirdPartyManager();
                    occBeneficiaryManager.Initialize();
                }
                return occBeneficiaryManager;
            }
        }


        protected BeneficiaryOccasionalThirdParty OccasionalBeneficiaryEntity
        {
            get
            {
                // Searched by transaction number, category and site. Only when the beneficiary is
                // occasional and nothing is found is a new instance created; otherwise a miss
                // leaves it null and the search runs again on the next read.
                if (m_OccasionalBeneficiaryEntity == null)
                {
                    m_OccasionalBeneficiaryEntity =
                        OccasionalBeneficiaryManager.SearchByTrnNumber(TransactionNumber, TransactionCategory,
                                                                       SiteNumber);

                    if (BeneficiaryTHPOccasionalFlag &&
                        m_OccasionalBeneficiaryEntity == null)
                    {
                        m_OccasionalBeneficiaryEntity =
                            OccasionalBeneficiaryManager.NewInstance();
                    }
                }
                return m_OccasionalBeneficiaryEntity;
            }
            set { SetOccasionalBeneficiaryEntity(value); }
        }

        /// <summary>
        /// Returns the field without searching or creating, so the save methods below act only on
        /// an entity already loaded or set.
        /// </summary>
        internal BeneficiaryOccasionalThirdParty OccasionalBeneficiaryTHP
        {
            get { return m_OccasionalBeneficiaryEntity; }
        }


        /// <summary>
        /// Replaces the cached entity directly and skips the search in OccasionalBeneficiaryEntity.
        /// </summary>
        public void SetOccasionalBeneficiaryEntity(
            BeneficiaryOccasionalThirdParty occBeneficiary)
        {
            m_OccasionalBeneficiaryEntity = occBeneficiary;
        }

        public int? OccasionalBeneficiaryThpID
        {
            get
            {
                // Reading OccasionalBeneficiaryEntity here can trigger the search and, with the
                // flag set, the creation of a new instance.
                if (OccasionalBeneficiaryEntity == null)
                    return null;
                return OccasionalBeneficiaryEntity.OccasionalThirdPartyID;
            }
        }

        public String BeneficiaryDescription 
        {
            get
            {
                if(BeneficiaryTHPOccasionalFlag)
                {
                    if (OccasionalBeneficiaryEntity != null)
                        return OccasionalBeneficiaryEntity.Description;
                }
                else
                {
                    // The property call fills the field first, so the field read next holds the
                    // same object.
                    if (BeneficiaryThirdParty != null)
                        return beneficiaryThirdParty.Description;
                }
                return  null;
            }
        }

        public void SaveOccasionalBeneficiaryEntityToDataSet()
        {
            if (OccasionalBeneficiaryTHP != null)
                OccasionalBeneficiaryManager.SaveInstanceChangesToDataSet(OccasionalBeneficiaryTHP);
        }

        /// <summary>
        /// The entity itself is not passed on; the guard checks only that one is loaded before the
        /// manager's save receives the update options.
        /// </summary>
        public void SaveOccasionalBeneficiaryEntityToDB(
            DataSetHelperUpdateMode updateMode,
            bool updateOnlyRecordsModifiedInCallingThread,
            DataSetUpdateTarget updateTarget,
            EntityManagerManagerTransactionMode transactionMode)
        {
            if (OccasionalBeneficiaryTHP != null)
                OccasionalBeneficiaryManager.SaveAllChangesToDB(updateMode, updateOnlyRecordsModifiedInCallingThread, updateTarget, transactionMode);
        }

        public void DeleteOccasionalBeneficiaryEntity()
        {
            // Reading the property may search first and, with the flag set and no stored record,
            // create a new instance that is then passed to DeleteInstance.
            if (OccasionalBeneficiaryEntity != null)
                OccasionalBeneficiaryManager.DeleteInstance(OccasionalBeneficiaryEntity);
        }
        #endregion Beneficiary Payee Elements
        #endregion Occasional Payee Elements

        #region Profile Management

        protected ThpProfileParams m_profileFilterParams;

        protected ThpProfileParams ProfileFilterParams
        {
            get
            {
                // The null check is needed on its own because IsProfileParamsChanged returns false
                // when nothing is cached.
                if ((null == m_profileFilterParams) || IsProfileParamsChanged())
                {
                    m_profileFilterParams = GetProfileParams();
                }
                return m_profileFilterParams;    
            }
        }


        /// <summary>
        /// Returns true unless every compared value matches the cached set. Example: cached
        /// transaction code T1 and current T2 set res to true, the inner block is skipped and true
        /// is returned, so ProfileFilterParams rebuilds.
        /// </summary>
        protected override bool IsProfileParamsChanged()
        {
            if (m_profileFilterParams == null)
                return false;

            var res = !(String.CompareOrdinal(m_profileFilterParams.TransactionCode, TransactionCode) == 0);

            // The country is compared only when the issuing branch and its address are available;
            // otherwise only the transaction code decides res at this point.
            if (IssuingBranchEntity != null && IssuingBranchEntity.Address != null)
                res = res ||
                      (String.CompareOrdinal(m_profileFilterParams.CountryCode, IssuingBranchEntity.Address.CountryCode) !=
                       0);
            if (!res)
            {
                if ((String.CompareOrdinal(m_profileFilterParams.PayerCode, CompanyCode) == 0) &&
                    (String.CompareOrdinal(m_profileFilterParams.PayerAccCode, DebitAccount) == 0))
                {
                    // Reading THPPayeeDefaultAccountID here may trigger its lookup; nullable IDs
                    // compare equal when both are null.
                    if ((m_profileFilterParams.PayerAccIDMain == DefaultDebitAccountID) &&
                        (String.CompareOrdinal(m_profileFilterParams.ThpPayeeCode, THPPayeeCode) == 0) &&
                        (String.CompareOrdinal(m_profileFilterParams.ThpPayeeCurrencyCode, THPPayeeCurrencyCode) == 0) &&
                        (m_profileFilterParams.ThpPayeeAccIDMain == THPPayeeDefaultAccountID)
                        )
                        return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Takes a snapshot of the current values. An override that adds fields still needs
        /// IsProfileParamsChanged to compare them for a rebuild to happen.
        /// </summary>
        protected virtual ThpProfileParams GetProfileParams()
        {
            return new ThpProfileParams
                {
                    TransactionCode = TransactionCode,
                    CountryCode = DebitAccountBranchCountry,
                    PayerCode = CompanyCode,
                    PayerAccCode = DebitAccount,
                    PayerAccIDMain = DefaultDebitAccountID,
                    ThpPayeeCode = THPPayeeCode,
                    ThpPayeeCurrencyCode = THPPayeeCurrencyCode,
                    ThpPayeeAccIDMain = THPPayeeDefaultAccountID
                };
        }

        protected override BaseProfileInfo GetProfileInfo()
        {
            // Reading ProfileFilterParams may rebuild the parameters first, so the profile always
            // reflects the current codes and account IDs.
            return PaymentProfileManager.Instance.GetThpProfileInfo(ProfileFilterParams);
        }
        #endregion Profile Management
     
        #region ISealingKey members

        /// <summary>
        /// The empty setters make assignments through ISealingKey have no effect; every value is
        /// computed from the transfer on each read.
        /// </summary>
        int ISealingKey.Status
        {
            get { return (int)Status; }
            set { }
        }

        int ISealingKey.DebitAccountID
        {
            // A missing debit account ID is reported as 0.
            get { return DebitAccountID ?? 0; }
            set { }
        }

        string ISealingKey.PayeeCode
        {
            get
            {
                // For an occasional payee the key uses the occasional entity's description, or
                // null without one, instead of the payee code.
                if (THPOccasionalFlag)
                {
                    return OccasionalEntity == null ? null : OccasionalEntity.Description;
                }
                return THPPayeeCode;
            }
            set { }
        }

        int ISealingKey.CreditAccountID
        {
            get
            {
                // Occasional payees use the helper's account ID; otherwise a missing
                // THPPayeeAccountID becomes 0.
                if (THPOccasionalFlag)
                    return OccasionalCreditAccountID;
                return THPPayeeAccountID ?? 0;
            }
            set { }
        }

        decimal ISealingKey.Amount
        {
            get { return Amount; }
            set { }
        }

        string ISealingKey.CurrencyCode
        {
            get { return CurrencyCode; }
            set { }
        }

        DateTime ISealingKey.CreationDate
        {
            // Without a creation date the current local time is used, so the value changes from
            // one read to the next.
            get { return Creation.Date ?? DateTime.Now; }
            set { }
        }
        #endregion  ISealingKey members

        #region Shared methods

        /// <summary>
        /// Fills benefRef only when it is empty and the payee has an additional identifier, and
        /// always returns true. Example: a 16-character identifier ABCDEFGHIJKLMNOP gives
        /// ABCDEFGHIJKL, while XYZ is copied whole.
        /// </summary>
        protected bool SetBeneficairyReference(ref string benefRef)
        {
            // (refernece of THP) 
            if (String.IsNullOrEmpty(benefRef) && !String.IsNullOrEmpty(PayeeAdditionalIdentifier))
            {
                // Data Limitation (12 letters only) 
                int numberOfLetters = PayeeAdditionalIdentifier.Length >= 12
                                          ? 12
                                          : PayeeAdditionalIdentifier.Length;
                // PayeeAdditionalIdentifier is re-evaluated on each read here, so its source is
                // chosen again by THPOccasionalFlag every time.
                benefRef = PayeeAdditionalIdentifier.Substring(0, numberOfLetters);
            }
            return true;
        }
	 
        #endregion Shared methods
    }
}
