/*
 * Extends the payment base entity with a company payee: its code, account and account ID, and the
 * branch country of that account. Payer and payee bank accounts are loaded lazily, each under a
 * temporarily switched global security feature that is restored afterwards. The profile lookup
 * keeps a snapshot of the key fields and rebuilds it whenever any of them differs from the
 * entity's current values. Explicit ISealingKey members give a read-only view of status, accounts,
 * payee, amount, currency and creation date. Explicit IPaymentBaseEntity and IEntityValidation
 * members pass straight through to the base.
 */
using System;

using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Core.Technical;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.Parties;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using IFormatProvider = System.IFormatProvider;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// The type parameter T must be a reference type implementing IBaseBaseEntity.
	/// </summary>
	public class PaymentInternalBaseEntity<T> : PaymentBaseEntity<T>,
        IPaymentInternalBaseEntity, ISealingKey
        where T : class, IBaseBaseEntity
    {
         /// <summary>
         /// Holds the last country found for the payee account's branch; it is cleared whenever the
         /// payee account entity is reloaded.
         /// </summary>
         private string m_PayeeAccountBranchCountry;


        [PropertyCategory(PropertyCategory.BackOfficeParty)]
        [TableBinding("PAYMENT", "BENEFICIARY_CMP")]
        public string ApplicantCode
        {
            get { return m_applicantCode; }
            // Stores the value uppercased through the base setter, bound to
            // PAYMENT.BENEFICIARY_CMP.
            set { SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value); }
        }
          
       

        #region internal properties


        /// <summary>
        /// Gets the Payee Account Branch's Country
        /// </summary>
        public string PayeeAccountBranchCountry
        {
            get
            {
                // If the payee account, its branch code or the branch lookup is missing, the
                // cached country is returned unchanged, which may be null or an earlier value.
                if (CmpPayeeAccountEntity != null)
                {
                    var branchCode = CmpPayeeAccountEntity.BranchCode;
                    if (!String.IsNullOrEmpty(branchCode))
                    {
                        var branch = BranchManager.Instance.GetInstance(branchCode, true);
                        if (branch != null)
                        {
                            m_PayeeAccountBranchCountry = branch.Address.CountryCode;
                        }
                    }
                }
                return m_PayeeAccountBranchCountry;
            }
        }

        #endregion
        #region Payer account

        /// <summary>
        /// Loads the debit account once and caches it; later calls return the cached entity until
        /// m_DebitAccountEntity is reset.
        /// </summary>
        protected override BankAccountEntity GetDebitAccountEntity()
        {
            if (m_DebitAccountEntity == null)
            {
                var oldSecurityFeature = SecurityManager.Instance.SecurityFeature;
                try
                {
                    // The security feature is a setting on the shared SecurityManager instance, so
                    // the finally block must restore it even when the lookup throws, or later code
                    // would run under SF_Module.
                    SecurityManager.Instance.SecurityFeature = SecurityFeature.SF_Module;
                    m_DebitAccountEntity = BankAccountManager.Instance.GetInstance(DebitAccount, true);
                }
                finally
                {
                    SecurityManager.Instance.SecurityFeature = oldSecurityFeature;
                }
            }
            return m_DebitAccountEntity;
        }

        #endregion

        private int? m_cmpPayeeAccountID;

        protected override BankAccountEntity GetCmpPayeeAccountEntity()
        {
            if (m_CmpPayeeAccountEntity == null)
            {
                var oldSecurityFeature = SecurityManager.Instance.SecurityFeature;
                try
                {
                    // Clearing the cached branch country here keeps PayeeAccountBranchCountry from
                    // reporting a country that belonged to a previously loaded account.
                    m_PayeeAccountBranchCountry = null;
                    // Unlike the debit account, the payee account is looked up with the security
                    // feature set to SF_None, then restored in finally.
                    SecurityManager.Instance.SecurityFeature = SecurityFeature.SF_None;
                    m_CmpPayeeAccountEntity = BankAccountManager.Instance.GetInstance(CmpPayeeAccount, true);
                }
                finally
                {
                    SecurityManager.Instance.SecurityFeature = oldSecurityFeature;
                }
            }
            return m_CmpPayeeAccountEntity;
        }

        [TableBinding("PAYMENT", "R_CASH_ACCOUNT_ID")]
        [PropertyCategory(PropertyCategory.BackOfficeParty)]
        public int? CmpPayeeAccountID
        {
            get
            {
                return m_cmpPayeeAccountID;
            }
            set
            {
               
                // The cached default account ID is cleared before the new ID is stored, so
                // CmpPayeeeDefaultAccountID recomputes it from the new account ID.
                if (m_cmpPayeeAccountID != value)
                {
                    m_CmpPayeeDefaultAccountID = null;
                }

                SetPropertyValue<int?>("CmpPayeeAccountID", ref m_cmpPayeeAccountID, value);
            }
        }

        private int? m_CmpPayeeDefaultAccountID;
        public int? CmpPayeeeDefaultAccountID
        {
            get
            {   
                // Only a non-null result is cached; a null account ID or a null lookup result
                // makes the next read query AccountIDManagerBank again.
                if (!m_CmpPayeeDefaultAccountID.HasValue)
                {
                    if ((CmpPayeeAccountID != null))
                    {
                        m_CmpPayeeDefaultAccountID = AccountIDManagerBank.Instance.GetIDByItemID((int)CmpPayeeAccountID);
                    }
                }
                return m_CmpPayeeDefaultAccountID;
            }
        }


       

        [TableBinding("PAYMENT", "CASH_CMP")]
        [PropertyValidation(true, 1), PropertyCategory(PropertyCategory.BackOfficeParty)]
        public string CmpPayeeCode
        {
        get { return m_cmpPayeeCode; }
        set { SetToUpperPropertyValue("CmpPayeeCode", ref m_cmpPayeeCode, value); }
    }

        #region ProfileParams

        protected CompanyProfileParams m_profileFilterParams;

        protected CompanyProfileParams ProfileFilterParams
        {
            get
            {
                // Rebuilt on first use and whenever a key field has changed since the last
                // snapshot.
                if (m_profileFilterParams == null || IsProfileParamsChanged())
                    m_profileFilterParams = GetProfileParams();

                return m_profileFilterParams;
            }
        }


        protected override bool IsProfileParamsChanged()
        {
            // With no snapshot yet there is nothing to compare, and the ProfileFilterParams getter
            // builds one on its null check anyway.
            if (m_profileFilterParams == null)
                return false;

            // Strings are compared ordinally, so a change of letter case alone counts as a change;
            // for example, if DebitAccount moves from A1 to A2, PayerAccCode still holds A1, the
            // method returns true and the params are rebuilt.
            return (String.CompareOrdinal(m_profileFilterParams.TransactionCode, TransactionCode) != 0 ||
                    String.CompareOrdinal(m_profileFilterParams.CountryCode, CountryCode) != 0 ||
                    String.CompareOrdinal(m_profileFilterParams.PayerCode, CompanyCode) != 0 ||
                    String.CompareOrdinal(m_profileFilterParams.PayerAccCode, DebitAccount) != 0 ||
                    m_profileFilterParams.PayerAccIDMain != DefaultDebitAccountID ||
                    String.CompareOrdinal(m_profileFilterParams.CmpPayeeAccCode, CmpPayeeAccount) != 0 ||
                    m_profileFilterParams.CmpPayeeAccIDMain != CmpPayeeeDefaultAccountID);

        }

        /// <summary>
        /// Virtual, so subclasses can add fields; the same fields must also be checked in
        /// IsProfileParamsChanged, or stale params would keep being reused.
        /// </summary>
        protected virtual CompanyProfileParams GetProfileParams()
        {
            var result = new CompanyProfileParams();

            result.TransactionCode = TransactionCode;
            // The params' CountryCode is filled from the debit account's branch country.
            result.CountryCode = DebitAccountBranchCountry;
            result.PayerCode = CompanyCode;
            result.PayerAccCode = DebitAccount;
            result.PayerAccIDMain = DefaultDebitAccountID;
            result.CmpPayeeAccCode = CmpPayeeAccount;
            result.CmpPayeeAccIDMain = CmpPayeeeDefaultAccountID;

            return result;
        }

        /// <summary>
        /// Asks the profile manager for company profile info using the current, freshly checked
        /// params.
        /// </summary>
        protected override BaseProfileInfo GetProfileInfo()
        {
            return PaymentProfileManager.Instance.GetCompanyProfileInfo(ProfileFilterParams);
        }
        #endregion

        #region ISealingKey Members

        /// <summary>
        /// The ISealingKey setters are empty, so values written through the interface are discarded
        /// and the getters always reflect the entity.
        /// </summary>
        int ISealingKey.Status
        {
            get
            {
                return (int)Status;
            }
            set
            {

            }
        }

        int ISealingKey.DebitAccountID
        {
            // A null debit account ID is reported as 0; the credit account ID below does the same.
            get { return DebitAccountID ?? 0; }
            set
            {
            } 
        }

        string ISealingKey.PayeeCode
        {
            // The sealing key's payee is the company payee code.
            get { return CmpPayeeCode; }
            set { }
        }

        int ISealingKey.CreditAccountID
        {
            get { return CmpPayeeAccountID ?? 0; }
            set
            {
            }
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
            // With no creation date, the current time is used, so the key's date then depends on
            // when it is read.
            get { return Creation.Date ?? DateTime.Now; }
            set { }
        }
        #endregion

        #region IPaymentBaseEntity Members

        /// <summary>
        /// The ZU_01 to ZU_10 members only forward reads and writes to the base properties of the
        /// same name.
        /// </summary>
        string IPaymentBaseEntity.ZU_01
        {
            get
            {
                return base.ZU_01;
            }
            set
            {
                base.ZU_01 = value;
            }
        }

        string IPaymentBaseEntity.ZU_02
        {
            get
            {
                return base.ZU_02;
            }
            set
            {
                base.ZU_02 = value;
            }
        }

        string IPaymentBaseEntity.ZU_03
        {
            get
            {
                return base.ZU_03;
            }
            set
            {
                base.ZU_03 = value;
            }
        }

        string IPaymentBaseEntity.ZU_04
        {
            get
            {
                return base.ZU_04;
            }
            set
            {
                base.ZU_04 = value;
            }
        }


        string IPaymentBaseEntity.ZU_05
        {
            get
            {
                return base.ZU_05;
            }
            set
            {
                base.ZU_05 = value;
            }
        }

        string IPaymentBaseEntity.ZU_06
        {
            get
            {
                return base.ZU_06;
            }
            set
            {
                base.ZU_06 = value;
            }
        }
        string IPaymentBaseEntity.ZU_07
        {
            get
            {
                return base.ZU_07;
            }
            set
            {
                base.ZU_07 = value;
            }
        }
        string IPaymentBaseEntity.ZU_08
        {
            get
            {
                return base.ZU_08;
            }
            set
            {
                base.ZU_08 = value;
            }
        }
        string IPaymentBaseEntity.ZU_09
        {
            get
            {
                return base.ZU_09;
            }
            set
            {
                base.ZU_09 = value;
            }
        }
        string IPaymentBaseEntity.ZU_10
        {
            get
            {
                return base.ZU_10;
            }
            set
            {
                base.ZU_10 = value;
            }
        }

        /// <summary>
        /// Read-only pass-through to the base Warnings.
        /// </summary>
        string IEntityValidation.Warnings
        {
            get
            {
                return base.Warnings;
            }
        }

        #endregion
    }
}
