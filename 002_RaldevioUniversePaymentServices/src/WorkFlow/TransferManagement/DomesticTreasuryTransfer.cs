/*
 * Models a domestic treasury transfer as a persisted entity whose state is spread over the
 * CASH_TRANSFER table and one PAYMENT column. Binding attributes map each property to a column,
 * and each setter goes through the base class's SetPropertyValue family. Several protected
 * properties expose fields held by the base entity so they can be bound to CASH_TRANSFER columns.
 * The issuing branch feeds the company-profile lookup: GetProfileParams puts it into the profile
 * parameters, and IsProfileParamsChanged compares it with the cached ones. Validation helpers are
 * created lazily and released in Dispose, and an empty filter type is declared alongside.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.Udf.Services.Entities;

using Raldevio.Universe.Payment.Services.CommonElements;

using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Core.Services.CommonElements;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// The attribute ties the entity to the CASH_TRANSFER table, and the generic argument makes the
    /// base class work against IDomesticTreasuryTransfer, the same type the Specification override
    /// validates.
    /// </summary>
    [UdfTableBinding("CASH_TRANSFER")]
    public class DomesticTreasuryTransfer : PaymentInternalBaseEntity<IDomesticTreasuryTransfer>, IDomesticTreasuryTransfer
    {
        #region Fields

        /// <summary>
        /// Shared by Purpose and PurposeDomTre, so one value feeds both the PAYMENT and
        /// CASH_TRANSFER AIM columns; it is protected, so subclasses can also reach it directly.
        /// </summary>
        protected PurposeType m_purpose;

        DomesticAllocationOfCharges m_disbursementFlag;

        DomesticMethodOfPayment m_methodOfPayment;

        bool m_payeeReminderFlag;

        ReminderMode m_payeeReminderMode;

        string m_payeeReminderNumber;

        bool m_payeeBankReminderFlag;

        ReminderMode m_payeeBankReminderMode;

        string m_payeeBankReminderNumber;

        bool m_contractSettlementFlag;

        bool m_intercompanyFlag;

        bool m_beneficiaryIDRequiredFlag;

        bool m_exclusiveSettlementFlag;

        /// <summary>
        /// Stays null until Invoices is first read, and Dispose sets it back to null.
        /// </summary>
        StringLines7 m_invoices;

        bool m_priorityFlag;

        bool m_RTGSFlag;

        int? m_ApplicantSuffix;

        int? m_CompanySuffix;

        string m_freeText3;

        bool m_confirmFlag;

        bool m_remittanceFlag;

        int m_domesticTreasuryTransferID;

        /// <summary>
        /// Built lazily by the Specification getter; it is null until then and again after Dispose.
        /// </summary>
        protected DomesticTreasuryImportValidationSpecification m_Specification = null;

        /// <summary>
        /// Built lazily by the Validator getter; this class owns it, so Dispose disposes it before
        /// dropping the reference.
        /// </summary>
        protected DomesticTreasuryValidator m_Validator = null;


        #endregion


        #region Methods

        /// <summary>
        /// Releases the lazily built helpers first, so the derived references are already cleared
        /// when the base Dispose runs last.
        /// </summary>
        public override void Dispose()
        {
            // Dropping the reference means a later read of Invoices builds a fresh, empty
            // StringLines7.
            m_invoices = null;

            // The null check covers the case where Validator was never read and nothing was
            // created.
            if (m_Validator != null)
            {
                m_Validator.Dispose();
                m_Validator = null;
            }

            // The specification is only dereferenced, not disposed; a later read of Specification
            // creates a new one.
            m_Specification = null;

            base.Dispose();
        }
        #endregion

        #region Properties

        /// <summary>
        /// Writes the base field m_applicantCode through SetToUpperPropertyValue and binds it to
        /// BENEFICIARY_CMP; it is protected, so it serves the table binding rather than outside
        /// callers.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "BENEFICIARY_CMP")]
        protected string ApplicantCodeDomTre
        {
            get { return m_applicantCode; }
            set { SetToUpperPropertyValue("ApplicantCodeDomTre", ref m_applicantCode, value); }
        }
        
        /// <summary>
        /// Besides being stored, this value drives the profile lookup below: GetProfileParams
        /// copies it into BranchCode, and IsProfileParamsChanged compares it against the cached
        /// BranchCode.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "BRANCH_CODE")]
        [PropertyValidation(true, 1)]
        [PropertyCategory(10)]
        public string IssuingBranch
        {
            get { return m_issuingBranch; }
            set
            {
                // A null or empty value falls back to the debit account's branch code. For
                // example, setting "" while DebitAccountBranchCode is "AB1" passes "AB1" on. If
                // that fallback is itself null or empty, it is passed on unchanged.
                if (String.IsNullOrEmpty(value))
                    value = DebitAccountBranchCode;
                SetToUpperPropertyValue("IssuingBranch", ref m_issuingBranch, value);
            }
        }

        [TableBinding("CASH_TRANSFER", "RATE")]
        [PropertyCategory(20)]
        public override  decimal Rate
        {
            get { return m_rate; }
            // Delegates to SetRateValue in the base class instead of SetPropertyValue, so any rate
            // handling there applies to this override too.
            set { SetRateValue(value); }
        }

        /// <summary>
        /// Exposes the base m_valueDate under a second name so it can be bound to SELL_BY_DATE.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "SELL_BY_DATE")]
        public DateTime ValueDateDomTre
        {
            get { return m_valueDate; }
            set { SetPropertyValue<DateTime>("ValueDateDomTre", ref m_valueDate, value); }
        }

        /// <summary>
        /// Purpose and PurposeDomTre read and write the same field with the same converter but bind
        /// to different tables. Setting either one changes what both return, while the change is
        /// reported under the name of the property that was set.
        /// </summary>
        [ConvertableTableBinding("PAYMENT", "AIM", typeof(PurposeTypePropertyConverter))]
        [PropertyCategory(20)]
        public PurposeType Purpose
        {
            get { return m_purpose; }
            set { SetPropertyValue<PurposeType>("Purpose", ref m_purpose, value); }
        }
        [ConvertableTableBinding("CASH_TRANSFER", "AIM", typeof(PurposeTypePropertyConverter))]
        protected PurposeType PurposeDomTre
        {
            get { return m_purpose; }
            set { SetPropertyValue<PurposeType>("PurposeDomTre", ref m_purpose, value); }
        }

        /// <summary>
        /// DisbursementFlag and MethodOfPayment are enum values that reach CHARGE_FLAG and
        /// PAYMENT_MODE through their own converters.
        /// </summary>
        [ConvertableTableBinding("CASH_TRANSFER", "CHARGE_FLAG", typeof(DomesticAllocationOfChargesPropertyConverter))]
        [PropertyCategory(20)]
        public DomesticAllocationOfCharges DisbursementFlag
        {
            get { return m_disbursementFlag; }
            set { SetPropertyValue<DomesticAllocationOfCharges>("DisbursementFlag", ref m_disbursementFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "PAYMENT_MODE", typeof(DomesticMethodOfPaymentPropertyConverter))]
        [PropertyCategory(20)]
        public DomesticMethodOfPayment MethodOfPayment
        {
            get { return m_methodOfPayment; }
            set { SetPropertyValue<DomesticMethodOfPayment>("MethodOfPayment", ref m_methodOfPayment, value); }
        }

        /// <summary>
        /// The payee reminder flag, mode and number, like the three bank reminder properties below,
        /// have independent setters; nothing here makes the mode or number depend on the flag.
        /// </summary>
        [ConvertableTableBinding("CASH_TRANSFER", "PAID_WARN_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool PayeeReminderFlag
        {
            get { return m_payeeReminderFlag; }
            set { SetPropertyValue<bool>("PayeeReminderFlag", ref m_payeeReminderFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "PAID_WARN_MODE", typeof(ReminderModePropertyConverter))]
        [PropertyCategory(40)]
        public ReminderMode PayeeReminderMode
        {
            get { return m_payeeReminderMode; }
            set { SetPropertyValue<ReminderMode>("PayeeReminderMode", ref m_payeeReminderMode, value); }
        }

        [TableBinding("CASH_TRANSFER", "PAID_WARN_CODE")]
        [PropertyCategory(40)]
        public string PayeeReminderNumber
        {
            get { return m_payeeReminderNumber; }
            set { SetPropertyValue<string>("PayeeReminderNumber", ref m_payeeReminderNumber, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "WARN_BANK_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool PayeeBankReminderFlag
        {
            get { return m_payeeBankReminderFlag; }
            set { SetPropertyValue<bool>("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "WARN_BANK_MODE", typeof(ReminderModePropertyConverter))]
        [PropertyCategory(40)]
        public ReminderMode PayeeBankReminderMode
        {
            get { return m_payeeBankReminderMode; }
            set { SetPropertyValue<ReminderMode>("PayeeBankReminderMode", ref m_payeeBankReminderMode, value); }
        }

        [TableBinding("CASH_TRANSFER", "WARN_BANK_CODE")]
        [PropertyCategory(40)]
        public string PayeeBankReminderNumber
        {
            get { return m_payeeBankReminderNumber; }
            set { SetPropertyValue<string>("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "CONTRACT_PAY", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool ContractSettlementFlag
        {
            get { return m_contractSettlementFlag; }
            set { SetPropertyValue<bool>("ContractSettlementFlag", ref m_contractSettlementFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "INTRA_GROUP_PAY", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool IntercompanyFlag
        {
            get { return m_intercompanyFlag; }
            set { SetPropertyValue<bool>("IntercompanyFlag", ref m_intercompanyFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "IDENT_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool BeneficiaryIDRequiredFlag
        {
            get { return m_beneficiaryIDRequiredFlag; }
            set { SetPropertyValue<bool>("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "PAY_EXC_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool ExclusiveSettlementFlag
        {
            get { return m_exclusiveSettlementFlag; }
            set { SetPropertyValue<bool>("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value); }
        }

        /// <summary>
        /// Seven bindings map INVOICE1 to INVOICE7 onto Line1 to Line7 of the StringLines7 object,
        /// and each column has its own PropertyValidation entry with the same arguments. The
        /// property has no setter, so callers edit the lines of the returned object.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "INVOICE4", "Line4")]
        [TableBinding("CASH_TRANSFER", "INVOICE1", "Line1")]
        [TableBinding("CASH_TRANSFER", "INVOICE2", "Line2")]
        [TableBinding("CASH_TRANSFER", "INVOICE3", "Line3")]
        [TableBinding("CASH_TRANSFER", "INVOICE5", "Line5")]
        [TableBinding("CASH_TRANSFER", "INVOICE6", "Line6")]
        [TableBinding("CASH_TRANSFER", "INVOICE7", "Line7")]
        [PropertyCategory(40)]
        [PropertyValidation(true, 4, "INVOICE1", 27)]
        [PropertyValidation(true, 4, "INVOICE2", 27)]
        [PropertyValidation(true, 4, "INVOICE3", 27)]
        [PropertyValidation(true, 4, "INVOICE4", 27)]
        [PropertyValidation(true, 4, "INVOICE5", 27)]
        [PropertyValidation(true, 4, "INVOICE6", 27)]
        [PropertyValidation(true, 4, "INVOICE7", 27)]
        public StringLines7 Invoices
        {
            get
            {
                // Lazy creation passes this entity as owner of the lines object, so the getter
                // never returns null.
                if (m_invoices == null)
                {
                    m_invoices = new StringLines7(this);
                }
                return m_invoices;
            }
        }

        /// <summary>
        /// PriorityFlag and RTGSFlag are separate columns; setting one does not touch the other.
        /// </summary>
        [ConvertableTableBinding("CASH_TRANSFER", "PRIORITY", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool PriorityFlag
        {
            get { return m_priorityFlag; }
            set { SetPropertyValue<bool>("PriorityFlag", ref m_priorityFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "RTGS_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(40)]
        public bool RTGSFlag
        {
            get { return m_RTGSFlag; }
            set { SetPropertyValue<bool>("RTGSFlag", ref m_RTGSFlag, value); }
        }
        
        /// <summary>
        /// Nullable, so the entity can hold no suffix at all as distinct from 0; the same holds for
        /// CompanySuffix.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "BENEFICIARY_SUFF")]
        [PropertyCategory(10)]
        public int? ApplicantSuffix
        {
            get { return m_ApplicantSuffix; }
            set { SetPropertyValue<int?>("ApplicantSuffix", ref m_ApplicantSuffix, value); }
        }

        [TableBinding("CASH_TRANSFER", "CMP_SUFF")]
        [PropertyCategory(10)]
        public int? CompanySuffix
        {
            get { return m_CompanySuffix; }
            set { SetPropertyValue<int?>("CompanySuffix", ref m_CompanySuffix, value); }
        }


        [TableBinding("CASH_TRANSFER", "VARIOUS_LINE3")]
        [PropertyCategory(40)]
        public string FreeText3
        {
            get { return m_freeText3; }
            set { SetPropertyValue<string>("FreeText3", ref m_freeText3, value); }
        }

        /// <summary>
        /// Binds the base m_ticketFlag to TICKET_FLAG; the change is passed to SetPropertyValue
        /// under the name TicketFlag rather than TicketFlagDomTre.
        /// </summary>
        [ConvertableTableBinding("CASH_TRANSFER", "TICKET_FLAG", typeof(BoolPropertyConverter))]
        protected bool TicketFlagDomTre
        {
            get { return m_ticketFlag; }
            set { SetPropertyValue<bool>("TicketFlag", ref m_ticketFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "CONFIRM_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(50)]
        public bool ConfirmFlag
        {
            get { return m_confirmFlag; }
            set { SetPropertyValue<bool>("ConfirmFlag", ref m_confirmFlag, value); }
        }

        [ConvertableTableBinding("CASH_TRANSFER", "DEPOSIT_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(50)]
        public bool RemittanceFlag
        {
            get { return m_remittanceFlag; }
            set { SetPropertyValue<bool>("RemittanceFlag", ref m_remittanceFlag, value); }
        }

        /// <summary>
        /// Bound to CASH_TRANSFER_ID, and settable only from this class hierarchy, not through the
        /// public surface.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "CASH_TRANSFER_ID")]
        protected int DomesticTreasuryTransferID
        {
            get { return m_domesticTreasuryTransferID; }
            set { SetPropertyValue<int>("DomesticTreasuryTransferID", ref m_domesticTreasuryTransferID, value); }
        }

        /// <summary>
        /// Like the other DomTre properties, it aliases a base field, here m_siteNumber, only to
        /// bind it to a CASH_TRANSFER column.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "SITE_NUMBER")]
        protected short SiteNumberDomTre
        {
            get { return m_siteNumber; }
            set { SetPropertyValue<short>("SiteNumberDomTre", ref m_siteNumber, value); }
        }

        /// <summary>
        /// Aliases the base m_transactionNumber so it is stored in PAYMENT_CODE.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "PAYMENT_CODE")]
        protected string TransactionNumberDomTre
        {
            get { return m_transactionNumber; }
            set { SetPropertyValue<string>("TransactionNumberDomTre", ref m_transactionNumber, value); }
        }

        /// <summary>
        /// ZU_01 to ZU_10 hide the base members with new only to attach CASH_TRANSFER bindings and
        /// category 80. The values stay in the base, so reading through a base-typed or
        /// derived-typed reference gives the same result.
        /// </summary>
        [TableBinding("CASH_TRANSFER", "ZU_01")]
        [PropertyCategory(80)]
        public new string ZU_01
        {
            get { return base.ZU_01; }
            set { base.ZU_01 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_02")]
        [PropertyCategory(80)]
        public new string ZU_02
        {
            get { return base.ZU_02; }
            set { base.ZU_02 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_03")]
        [PropertyCategory(80)]
        public new string ZU_03
        {
            get { return base.ZU_03; }
            set { base.ZU_03 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_04")]
        [PropertyCategory(80)]
        public new string ZU_04
        {
            get { return base.ZU_04; }
            set { base.ZU_04 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_05")]
        [PropertyCategory(80)]
        public new string ZU_05
        {
            get { return base.ZU_05; }
            set { base.ZU_05 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_06")]
        [PropertyCategory(80)]
        public new string ZU_06
        {
            get { return base.ZU_06; }
            set { base.ZU_06 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_07")]
        [PropertyCategory(80)]
        public new string ZU_07
        {
            get { return base.ZU_07; }
            set { base.ZU_07 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_08")]
        [PropertyCategory(80)]
        public new string ZU_08
        {
            get { return base.ZU_08; }
            set { base.ZU_08 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_09")]
        [PropertyCategory(80)]
        public new string ZU_09
        {
            get { return base.ZU_09; }
            set { base.ZU_09 = value; }
        }
        [TableBinding("CASH_TRANSFER", "ZU_10")]
        [PropertyCategory(80)]
        public new string ZU_10
        {
            get { return base.ZU_10; }
            set { base.ZU_10 = value; }
        }



        /// <summary>
        /// Created on first access and reused afterwards; the base class receives this import
        /// validation specification typed against IDomesticTreasuryTransfer.
        /// </summary>
        protected override Specification<IDomesticTreasuryTransfer> Specification
        {
            get
            {
                if (m_Specification == null)
                {
                    m_Specification = new DomesticTreasuryImportValidationSpecification();
                }
                return m_Specification;
            }
        }

        /// <summary>
        /// Follows the same lazy pattern as Specification: one DomesticTreasuryValidator per entity
        /// until Dispose releases it.
        /// </summary>
        public override IBaseValidator Validator
        {
            get
            {
                if (m_Validator == null)
                {
                    m_Validator = new DomesticTreasuryValidator();
                }
                return m_Validator;
            }
        }

        /// <summary>
        /// Decides whether the cached profile filter parameters no longer match the entity, adding
        /// the issuing branch to whatever the base class checks.
        /// </summary>
        protected override bool IsProfileParamsChanged()
        {
            // With no cached parameters this reports no change, before the base check runs at all.
            if (m_profileFilterParams == null)
                return false;

            // Any difference found by the base class decides the result without looking at the
            // branch.
            if (base.IsProfileParamsChanged())
                return true;

            // The comparison is ordinal, so case counts: a cached BranchCode of "AB1" against an
            // IssuingBranch of "ab1" or "AB2" counts as changed. Two nulls count as unchanged.
            return string.CompareOrdinal(m_profileFilterParams.BranchCode, IssuingBranch) != 0;
        }

        /// <summary>
        /// Extends the base parameters with the issuing branch, the same value
        /// IsProfileParamsChanged later compares against BranchCode.
        /// </summary>
        protected override CompanyProfileParams GetProfileParams()
        {
            CompanyProfileParams companyProfileParams = base.GetProfileParams();
            // Overwrites whatever BranchCode the base call set.
            companyProfileParams.BranchCode = IssuingBranch;
            return companyProfileParams;
        }
        #endregion
    }

    /// <summary>
    /// Adds no members; it only gives this entity type a PaymentFilter subclass of its own.
    /// </summary>
    public class DomesticTreasuryTransferFilter : PaymentFilter
    {} 
}
