/*
 * Models a domestic transfer as a persisted entity. Nearly every property is bound by attributes
 * to a column of the DOMESTIC_TRANSFER table, a few also to the payment order table, and each
 * setter stores its value through a base-class helper that receives the property's name. Several
 * pairs of public and protected properties share one backing field, so a single value is written
 * to both tables. Validation uses a DomesticValidator and a DomesticImportValidationSpecification,
 * both created on first access and released in Dispose. The issuing branch feeds both the profile
 * parameters and their change check, and SetValidationStatus fills or clears the SEPA additional
 * information after the base status is set.
 */
using System;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// Binds the whole entity to the DOMESTIC_TRANSFER table. The base type is closed over
    /// IDomesticTransfer, the same interface this class implements, so base members such as
    /// Specification are typed to it.
    /// </summary>
    [UdfTableBinding("DOMESTIC_TRANSFER")]
    public class DomesticTransfer : PaymentExternalBaseEntity<IDomesticTransfer>, IDomesticTransfer
    {
        #region Private fields

        /// <summary>
        /// Nullable suffixes, where null means the suffix was never set, which is different from a
        /// suffix of zero.
        /// </summary>
        private int? m_ApplicantSuffix;
        private int? m_CompanySuffix;

        /// <summary>
        /// Protected so subclasses can reach the purpose directly; it backs both Purpose and
        /// PurposeDom, so they always hold the same value.
        /// </summary>
        protected PurposeType m_purpose;

        private DomesticAllocationOfCharges m_disbursementFlag;
        private DomesticMethodOfPayment m_methodOfPayment;

        private bool m_payeeReminderFlag;
        private ReminderMode m_payeeReminderMode;
        private string m_payeeReminderNumber;
        private bool m_payeeBankReminderFlag;
        private ReminderMode m_payeeBankReminderMode;
        private string m_payeeBankReminderNumber;

        private bool m_contractSettlementFlag;
        private bool m_intercompanyFlag;
        private bool m_beneficiaryIDRequiredFlag;
        private bool m_exclusiveSettlementFlag;
        private StringLines7 m_invoices;
        private bool m_priorityFlag;
        private bool m_RTGSFlag;
        private string m_freeText3;
        private bool m_confirmFlag;
        private bool m_remittanceFlag;
        /// <summary>
        /// Starts as an empty string, so Purpose2 reads empty rather than null until it is
        /// assigned.
        /// </summary>
        public string m_purpose2 = string.Empty;
        private bool m_direct;
        private string m_benefRef;
        private bool m_GoodsPurchase;
        private string m_nif;
        private string m_nof;
        private string m_isinCode;
        /// <summary>
        /// Caches behind the Validator and Specification properties; both are null until first read
        /// and are set back to null by Dispose.
        /// </summary>
        protected DomesticValidator m_Validator;
        protected DomesticImportValidationSpecification m_Specification;
        #endregion Private fields

        #region IDisposable methods

        /// <summary>
        /// Drops the invoice lines and the specification, and disposes the validator before
        /// clearing it, so a later read of Validator builds a fresh one. The base releases its own
        /// state last.
        /// </summary>
        public override void Dispose()
        {
            m_invoices = null;
            if (m_Validator != null)
            {
                m_Validator.Dispose();
                m_Validator = null;
            }
            m_Specification = null;
            base.Dispose();
        }

        #endregion IDisposable methods

        #region Public properties

        #region Payee

        /// <summary>
        /// ApplicantCode and ApplicantCodeDom share m_applicantCode. This one maps the value to the
        /// payment order table and the protected twin maps it to DOMESTIC_TRANSFER, so setting
        /// either one changes what both columns receive. Both store the value through the
        /// upper-casing helper.
        /// </summary>
        [PropertyCategory((int)Category.Payee)]
        [TableBinding(PaymentTables.PaymentOrder, DomesticTransferFields.ApplicantCode)]
        public string ApplicantCode
        {
            get { return m_applicantCode; }
            set { SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ApplicantCode)]
        protected string ApplicantCodeDom
        {
            get { return m_applicantCode; }
            set { SetToUpperPropertyValue("ApplicantCodeDom", ref m_applicantCode, value); }
        }

        /// <summary>
        /// The suffixes are bound only to DOMESTIC_TRANSFER and go through the plain setter, with
        /// no upper-casing.
        /// </summary>
        [PropertyCategory((int)Category.Payee)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ApplicantSuffix)]
        public int? ApplicantSuffix
        {
            get { return m_ApplicantSuffix; }
            set { SetPropertyValue("ApplicantSuffix", ref m_ApplicantSuffix, value); }
        }

        [PropertyCategory((int)Category.Payee)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.CompanySuffix)]
        public int? CompanySuffix
        {
            get { return m_CompanySuffix; }
            set { SetPropertyValue("CompanySuffix", ref m_CompanySuffix, value); }
        }

        #endregion Payee

        #region WorkFlow

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.IssuingBranch)]
        [PropertyCategory((int)Category.Payee)]
        public string IssuingBranch
        {
            get { return m_issuingBranch; }
            set
            {
                // A null or empty branch falls back to the debit account's branch code, so the
                // debit account should be set first. For example, assigning "" while
                // DebitAccountBranchCode is "b01" stores "B01" through the upper-casing helper. If
                // that code is empty as well, the empty value is stored.
                if (string.IsNullOrEmpty(value))
                {
                    value = DebitAccountBranchCode;
                }

                SetToUpperPropertyValue("IssuingBranch", ref m_issuingBranch, value);
            }
        }

        #endregion WorkFlow

        #region Amount

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Rate)]
        [PropertyCategory((int)Category.Amount)]
        public override decimal Rate
        {
            get { return m_rate; }
            // The rate goes through SetRateValue rather than the generic setter, so any rate
            // handling in the base applies here as well; the getter returns the raw field.
            set { SetRateValue(value); }
        }

        /// <summary>
        /// Re-exposes the base value date under the DOMESTIC_TRANSFER binding, and passes it to the
        /// setter under the name ValueDateDom.
        /// </summary>
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ValueDate)]
        public DateTime ValueDateDom
        {
            get { return m_valueDate; }
            set { SetPropertyValue("ValueDateDom", ref m_valueDate, value); }
        }

        /// <summary>
        /// Purpose and PurposeDom share m_purpose. The converter type translates between the
        /// PurposeType value and its column form, once for the payment order table and once for
        /// DOMESTIC_TRANSFER.
        /// </summary>
        [PropertyCategory((int)Category.Amount)]
        [ConvertableTableBinding(PaymentTables.PaymentOrder, DomesticTransferFields.Purpose, typeof(PurposeTypePropertyConverter))]
        public PurposeType Purpose
        {
            get { return m_purpose; }
            set { SetPropertyValue("Purpose", ref m_purpose, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Purpose, typeof(PurposeTypePropertyConverter))]
        protected PurposeType PurposeDom
        {
            get { return m_purpose; }
            set { SetPropertyValue("PurposeDom", ref m_purpose, value); }
        }

        #endregion Amount

        #region Details

        /// <summary>
        /// Enum properties name a converter type in their binding, which maps between the enum
        /// value and the stored column value.
        /// </summary>
        [PropertyCategory((int)Category.Amount)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.DisbursementFlag, typeof(DomesticAllocationOfChargesPropertyConverter))]
        public DomesticAllocationOfCharges DisbursementFlag
        {
            get { return m_disbursementFlag; }
            set { SetPropertyValue("DisbursementFlag", ref m_disbursementFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.MethodOfPayment, typeof(DomesticMethodOfPaymentPropertyConverter))]
        [PropertyCategory((int)Category.Amount)]
        public DomesticMethodOfPayment MethodOfPayment
        {
            get { return m_methodOfPayment; }
            set { SetPropertyValue("MethodOfPayment", ref m_methodOfPayment, value); }
        }

        /// <summary>
        /// Bound only to DOMESTIC_TRANSFER and stored through the upper-casing helper.
        /// </summary>
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Purpose2)]
        public string Purpose2
        {
            get { return m_purpose2; }
            set { SetToUpperPropertyValue("Purpose2", ref m_purpose2, value); }
        }

        #endregion Details

        #region Reminder

        /// <summary>
        /// Boolean flags here are bound through BoolPropertyConverter, which maps each stored
        /// column value to and from bool. The payee and payee-bank reminders each combine a flag, a
        /// ReminderMode and a number string.
        /// </summary>
        [PropertyCategory((int)Category.Reminder)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeReminderFlag, typeof(BoolPropertyConverter))]
        public bool PayeeReminderFlag
        {
            get { return m_payeeReminderFlag; }
            set { SetPropertyValue("PayeeReminderFlag", ref m_payeeReminderFlag, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeReminderMode, typeof(ReminderModePropertyConverter))]
        public ReminderMode PayeeReminderMode
        {
            get { return m_payeeReminderMode; }
            set { SetPropertyValue("PayeeReminderMode", ref m_payeeReminderMode, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeReminderNumber)]
        [PropertyCategory((int)Category.Reminder)]
        public string PayeeReminderNumber
        {
            get { return m_payeeReminderNumber; }
            set { SetPropertyValue("PayeeReminderNumber", ref m_payeeReminderNumber, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeBankReminderFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Reminder)]
        public bool PayeeBankReminderFlag
        {
            get { return m_payeeBankReminderFlag; }
            set { SetPropertyValue("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeBankReminderMode, typeof(ReminderModePropertyConverter))]
        [PropertyCategory((int)Category.Reminder)]
        public ReminderMode PayeeBankReminderMode
        {
            get { return m_payeeBankReminderMode; }
            set { SetPropertyValue("PayeeBankReminderMode", ref m_payeeBankReminderMode, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PayeeBankReminderNumber)]
        [PropertyCategory((int)Category.Reminder)]
        public string PayeeBankReminderNumber
        {
            get { return m_payeeBankReminderNumber; }
            set { SetPropertyValue("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ContractSettlementFlag, typeof(BoolPropertyConverter))]
        public bool ContractSettlementFlag
        {
            get { return m_contractSettlementFlag; }
            set { SetPropertyValue("ContractSettlementFlag", ref m_contractSettlementFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.IntercompanyFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Reminder)]
        public bool IntercompanyFlag
        {
            get { return m_intercompanyFlag; }
            set { SetPropertyValue("IntercompanyFlag", ref m_intercompanyFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.BeneficiaryIDRequiredFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Reminder)]
        public bool BeneficiaryIDRequiredFlag
        {
            get { return m_beneficiaryIDRequiredFlag; }
            set { SetPropertyValue("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ExclusiveSettlementFlag, typeof(BoolPropertyConverter))]
        public bool ExclusiveSettlementFlag
        {
            get { return m_exclusiveSettlementFlag; }
            set { SetPropertyValue("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value); }
        }

        /// <summary>
        /// Each of the seven invoice lines is bound to its own column, Invoice1 to Invoice7, and is
        /// checked against the FieldSize.Invoice maximum length. The third argument of each binding
        /// names the StringLines7 line that it reads.
        /// </summary>
        [PropertyCategory((int)Category.Reminder)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line1", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line2", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line3", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line4", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line5", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line6", (int)FieldSize.Invoice)]
        [PropertyValidation(true, RuleType.CheckMaxLength, "Line7", (int)FieldSize.Invoice)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice1, "Line1")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice2, "Line2")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice3, "Line3")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice4, "Line4")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice5, "Line5")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice6, "Line6")]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Invoice7, "Line7")]
        public StringLines7 Invoices
        {
            get
            {
                // Created on first read with this entity as its owner. There is no setter, so
                // callers edit the lines in place. Dispose sets the field to null, so a read after
                // that builds a new instance.
                if (m_invoices == null)
                {
                    m_invoices = new StringLines7(this);
                }
                return m_invoices;
            }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.PriorityFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Reminder)]
        public bool PriorityFlag
        {
            get { return m_priorityFlag; }
            set { SetPropertyValue("PriorityFlag", ref m_priorityFlag, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.RTGSFlag, typeof(BoolPropertyConverter))]
        public bool RTGSFlag
        {
            get { return m_RTGSFlag; }
            set { SetPropertyValue("RTGSFlag", ref m_RTGSFlag, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.FreeText3)]
        public string FreeText3
        {
            get { return m_freeText3; }
            set { SetPropertyValue("FreeText3", ref m_freeText3, value); }
        }

        #endregion Reminder

        #region Locked properties

        /// <summary>
        /// These protected Dom properties map base fields (ticket flag, site number and transaction
        /// number) onto DOMESTIC_TRANSFER columns without adding public members.
        /// </summary>
        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.TicketFlag, typeof(BoolPropertyConverter))]
        protected bool TicketFlagDom
        {
            get { return m_ticketFlag; }
            set { SetPropertyValue("TicketFlag", ref m_ticketFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ConfirmFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Audit)]
        public bool ConfirmFlag
        {
            get { return m_confirmFlag; }
            set { SetPropertyValue("ConfirmFlag", ref m_confirmFlag, value); }
        }

        [ConvertableTableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.RemittanceFlag, typeof(BoolPropertyConverter))]
        [PropertyCategory((int)Category.Audit)]
        public bool RemittanceFlag
        {
            get { return m_remittanceFlag; }
            set { SetPropertyValue("RemittanceFlag", ref m_remittanceFlag, value); }
        }

        /// <summary>
        /// SetValidationStatus also copies this value into the SEPA additional information.
        /// </summary>
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.SiteNumber)]
        protected Int16 SiteNumberDom
        {
            get { return m_siteNumber; }
            set { SetPropertyValue("SiteNumberDom", ref m_siteNumber, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.TransactionNumber)]
        protected string TransactionNumberDom
        {
            get { return m_transactionNumber; }
            set { SetPropertyValue("TransactionNumberDom", ref m_transactionNumber, value); }
        }

        #endregion Locked properties

        #region UDF
        /// <summary>
        /// Each UDF property forwards to the base member of the same name and keeps no state of its
        /// own. Redeclaring it here lets the UDF category and a DOMESTIC_TRANSFER column binding
        /// attach to it.
        /// </summary>
        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_01")]
        public string ZU_01
        {
            get { return base.ZU_01; }
            set { base.ZU_01 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_02")]
        public string ZU_02
        {
            get { return base.ZU_02; }
            set { base.ZU_02 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_03")]
        public string ZU_03
        {
            get { return base.ZU_03; }
            set { base.ZU_03 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_04")]
        public string ZU_04
        {
            get { return base.ZU_04; }
            set { base.ZU_04 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_05")]
        public string ZU_05
        {
            get { return base.ZU_05; }
            set { base.ZU_05 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_06")]
        public string ZU_06
        {
            get { return base.ZU_06; }
            set { base.ZU_06 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_07")]
        public string ZU_07
        {
            get { return base.ZU_07; }
            set { base.ZU_07 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_08")]
        public string ZU_08
        {
            get { return base.ZU_08; }
            set { base.ZU_08 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_09")]
        public string ZU_09
        {
            get { return base.ZU_09; }
            set { base.ZU_09 = value; }
        }

        [PropertyCategory((int)Category.UDF)]
        [TableBinding("DOMESTIC_TRANSFER", "ZU_10")]
        public string ZU_10
        {
            get { return base.ZU_10; }
            set { base.ZU_10 = value; }
        }
        #endregion

        #region Spanish regulation

        /// <summary>
        /// Backed by m_DueDate, which starts at the data layer's null-date value rather than at
        /// default(DateTime).
        /// </summary>
        [PropertyCategory((int)Category.Amount)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.DueDate)]
        public DateTime DueDate
        {
            get { return m_DueDate; }
            set { SetPropertyValue("DueDate", ref m_DueDate, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.Direct)]
        [PropertyCategory((int)Category.Reminder)]
        public bool Direct
        {
            get { return m_direct; }
            set { SetPropertyValue("Direct", ref m_direct, value); }
        }

        [PropertyCategory((int)Category.Reminder)]
        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.BenefRef)]
        public string BenefRef
        {
            get { return m_benefRef; }
            set
            {
                // The value is passed by reference to SetBeneficairyReference before it is stored,
                // so whatever that method leaves in value is what gets saved.
                SetBeneficairyReference(ref value);
                SetPropertyValue("BenefRef", ref m_benefRef, value);
            }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.GoodsPurchase)]
        [PropertyCategory((int)Category.Operation)]
        public bool GoodsPurchase
        {
            get { return m_GoodsPurchase; }
            set { SetPropertyValue("GoodsPurchase", ref m_GoodsPurchase, value); }
        }

        /// <summary>
        /// NIF and NOF bind literal column names instead of DomesticTransferFields constants.
        /// </summary>
        [PropertyCategory((int)Category.Operation)]
        [TableBinding("DOMESTIC_TRANSFER", "NIF")]
        public string NIF
        {
            get { return m_nif; }
            set { SetPropertyValue("NIF", ref m_nif, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", "NOF")]
        [PropertyCategory((int)Category.Operation)]
        public string NOF
        {
            get { return m_nof; }
            set { SetPropertyValue("NOF", ref m_nof, value); }
        }

        [TableBinding("DOMESTIC_TRANSFER", DomesticTransferFields.ISINCode)]
        [PropertyCategory((int)Category.Operation)]
        public string ISINCode
        {
            get { return m_isinCode; }
            set { SetPropertyValue("ISINCode", ref m_isinCode, value); }
        }

        #endregion Spanish regulation

        #endregion Public properties
        #region Public method overrides

        public override IBaseValidator Validator
        {
            // Built on first read and then cached. After Dispose has disposed and cleared it, the
            // next read creates a new DomesticValidator.
            get { return m_Validator ?? (m_Validator = new DomesticValidator()); }
        }

        #endregion Public method overrides
        #region Private method overrides

        protected override Specification<IDomesticTransfer> Specification
        {
            // Cached the same way as Validator, but Dispose only drops the reference and does not
            // dispose it.
            get { return m_Specification ?? (m_Specification = new DomesticImportValidationSpecification()); }
        }

        protected override bool IsProfileParamsChanged()
        {
            // With no cached profile parameters there is nothing to compare against, so no change
            // is reported and the base check is skipped.
            if (m_profileFilterParams == null)
                return false;

            if (base.IsProfileParamsChanged())
                return true;

            // Besides the base comparison, a different issuing branch also counts as a change. The
            // ordinal compare is case-sensitive: for example, a cached "B01" against an
            // IssuingBranch of "B02" gives a non-zero result, so the method returns true.
            return string.CompareOrdinal(m_profileFilterParams.BranchCode, IssuingBranch) != 0;
        }

        protected override ThpProfileParams GetProfileParams()
        {
            // Takes the base parameters and adds the issuing branch, the same value that
            // IsProfileParamsChanged compares, so the cached parameters and the change check stay
            // in step.
            var currentParams = base.GetProfileParams();

            currentParams.BranchCode = IssuingBranch;

            return currentParams;
        }

        public override void SetValidationStatus(IBaseTransferEntity entity)
        {
            // The base status is set first, and the SEPA block below then decides on top of it.
            base.SetValidationStatus(entity);

            // SEPA details are filled only when the transfer is SEPA, the format is valid, and the
            // applicant, payer and issuing branch entities are all resolved. The && chain stops at
            // the first false, so IsFormatValid is not called for non-SEPA transfers.
            if (IsSEPA && IsFormatValid() && ApplicantCodeEntity != null && PayerCodeEntity != null && IssuingBranchEntity != null)
            {
                // Copies the site number, the debit, payee-bank and branch BIC codes, and the
                // applicant, payer and payee descriptions as they stand at this call.
                SEPAaddInfo.SiteNumber = SiteNumberDom;
                SEPAaddInfo.DebitAccountBICcode = DebitAccountBICCode;
                SEPAaddInfo.CreditAccountBICcode = PayeeBankBICCode;
                SEPAaddInfo.BranchAccountBICcode = BranchBicCode;
                SEPAaddInfo.ApplicantDescription = ApplicantDescription;
                SEPAaddInfo.PayorDescription = PayerDescription;
                SEPAaddInfo.PayeeDescription = PayeeDescription;
            }
            else
            {
                // In every other case the SEPA info is set to null, so details from an earlier
                // call never survive a failed check.
                SEPAaddInfo = null;
            }

        }
        #endregion Private method overrides
        #region Private, Protected, Internal

        /// <summary>
        /// Starts at the Database constant that stands for a null date column, so an unset due date
        /// reads as that marker.
        /// </summary>
        private DateTime m_DueDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;

        #endregion Private, Protected, Internal

        #region IEntityValidation

        /// <summary>
        /// Explicit interface implementation that returns the base Warnings; it can be reached only
        /// through IEntityValidation.
        /// </summary>
        string IEntityValidation.Warnings
        {
            get { return base.Warnings; }
        }

        #endregion
    }
}
