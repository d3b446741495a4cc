/*
 * Defines the international-transfer payment entity, whose properties are mapped to columns of the
 * PAYMENT and INTERNAT_TRANSFER tables by binding attributes, with converters for the bool and
 * enum columns. Setters pass through the base entity's SetPropertyValue or
 * SetToUpperPropertyValue. Several fields are exposed twice, once per table: applicant code,
 * disbursement account and purpose each keep one in-memory value bound to a column in both tables.
 * Validation uses a validator and an import specification that are created on first read and
 * released in Dispose. The profile overrides add the issuing branch and THP beneficiary code to
 * the base profile parameters and detect when they drift from the cached ones, and
 * SetValidationStatus fills or clears the SEPA extra info after base validation runs.
 */
using System;
using System.Data.SqlTypes;
using Raldevio.Universe.Core.Technical;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.WorkFlow;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// <see cref="IInternationalTransfer"/> Implementation
	/// </summary>
	[UdfTableBinding("INTERNAT_TRANSFER")]
	public class InternationalTransfer : PaymentExternalBaseEntity<IInternationalTransfer>, IInternationalTransfer
	{
        #region Fields

        /// <summary>
        /// Backing stores for the properties below. Each property reads one of these and writes it
        /// through a base-class setter, except where a setter notes otherwise. The nullable ints
        /// (the two suffixes and the disbursement account ID) can hold null, which stays distinct
        /// from zero.
        /// </summary>
        private int? m_ApplicantSuffix;
        private int? m_CompanySuffix;
        protected string m_cmpBeneficiaryCode;
        private bool m_amountInTransactionCurrencyFlag;
        /// <summary>
        /// Allocation-of-charges choice, converted to and from the CHARGE_FLAG column by
        /// InternationalAllocationOfChargesPropertyConverter.
        /// </summary>
        private InternationalAllocationOfCharges m_disbursementFlag;
        /// <summary>
        /// Shared by DisbursementAccount, bound to PAYMENT.CHARGE_ACC and set through the
        /// upper-casing setter, and DisbursementAccountInt, bound to INTERNAT_TRANSFER.CHARGE_ACC
        /// and set through plain SetPropertyValue.
        /// </summary>
        protected string m_disbursementAccount;
        private int? m_disbursementAccountID;
        private InternationalMethodOfPayment m_methodOfPayment;
        private bool m_currencyBuyFlag;
        private string m_currencyBuyReference;
        private DateTime? m_currencyBuyDate;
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
        private bool m_priorityFlag;
        private bool m_nettingFlag;
        private bool m_rtgsFlag;
        private bool m_bilateralInstructionFlag;
        private string m_bilateralInstructionText;
        /// <summary>
        /// Stays null until Invoices is first read, and Dispose sets it back to null.
        /// </summary>
        private StringLines6 m_invoices;
        private bool m_confirmFlag;
        private bool m_remittanceFlag;
        private int m_internationalTransferID;
        private bool m_correspondentOccasionalFlag;
        /// <summary>
        /// Shared by Purpose (PAYMENT.AIM) and PurposeInt (INTERNAT_TRANSFER.AIM), so both columns
        /// are bound to this one value.
        /// </summary>
        protected PurposeType m_purpose;
        private bool m_direct;
        private string m_benefRef;
        private bool m_GoodsPurchase;
        private string m_nif;
        private string m_nof;
        private string m_isinCode;
        /// <summary>
        /// Filled by the Validator getter only while it is null, so an instance already assigned
        /// here is kept. Dispose disposes it and clears it.
        /// </summary>
        protected InternationalValidator m_Validator;
        /// <summary>
        /// Filled by the Specification getter only while it is null. Dispose clears it without
        /// disposing it.
        /// </summary>
        protected InternationalImportValidationSpecification m_Specification;

        /// <summary>
        /// These start as empty strings, not null, so the correspondent getters return an empty
        /// string before any value is assigned.
        /// </summary>
        private string m_correspondentBranchCode = string.Empty;
        private string m_correspondentBICCode = string.Empty;
        /// <summary>
        /// <see cref="Purpose2"/>
        /// </summary>
        public string m_purpose2 = string.Empty;

        #endregion Fields


        /// <summary>
        /// Releases this class's own helpers before handing over to base.Dispose. The invoices
        /// wrapper and the specification are only dropped, while the validator is disposed and then
        /// dropped. Because the lazy getters test for null, reading Validator, Specification or
        /// Invoices after this builds new instances.
        /// </summary>
        public override void Dispose()
        {
            m_invoices = null;
            // The validator exists only if Validator was read at least once, so this check skips
            // the dispose call when it was never created.
            if (m_Validator != null)
            {
                m_Validator.Dispose();
                m_Validator = null;
            }
            m_Specification = null;
            base.Dispose();
        }

		#region Properties

	    /// <summary>
	    /// <see cref="IInternationalTransfer.ApplicantCode"/>
	    /// </summary>
	    [PropertyCategory(10)]
	    [TableBinding("PAYMENT", "BENEFICIARY_CMP")]
	    public string ApplicantCode
	    {
	        get { return m_applicantCode; }
	        // Reads the same m_applicantCode as ApplicantCodeInt. This public setter uses
	        // SetToUpperPropertyValue, while the protected one uses plain SetPropertyValue under
	        // its own change name.
	        set { SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value); }
	    }

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "BENEFICIARY_CMP")]
        protected string ApplicantCodeInt
        {
            get { return m_applicantCode; }
            // Writes m_applicantCode for the INTERNAT_TRANSFER.BENEFICIARY_CMP binding. It reports
            // the change as "ApplicantCodeInt" and skips the upper-case variant of the setter.
            set { SetPropertyValue("ApplicantCodeInt", ref m_applicantCode, value); }
        }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.ApplicantSuffix"/>
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "BENEFICIARY_SUFF")]
	    [PropertyCategory(10)]
	    public int? ApplicantSuffix
	    {
	        get { return m_ApplicantSuffix; }
	        set { SetPropertyValue("ApplicantSuffix", ref m_ApplicantSuffix, value); }
	    }
        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "CMP_SUFF")]
        [PropertyCategory(10)]
        public int? CompanySuffix
        {
            // Bound only to INTERNAT_TRANSFER.CMP_SUFF. Null is accepted and passed on like any
            // other value.
            get { return m_CompanySuffix; }
            set { SetPropertyValue("CompanySuffix", ref m_CompanySuffix, value); }
        }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.IssuingBranch"/>
	    /// </summary>
	    [PropertyValidation(true, 1)]
	    [TableBinding("INTERNAT_TRANSFER", "BRANCH_CODE")]
	    [PropertyCategory(10)]
	    public string IssuingBranch
	    {
	        get { return m_issuingBranch; }
	        set
	        {
	            // Null or empty input falls back to the debit account's branch code. For example,
	            // assigning "" while DebitAccountBranchCode is "0042" passes "0042" on to the
	            // setter. If DebitAccountBranchCode is also empty, that empty value goes through
	            // unchanged.
	            if (string.IsNullOrEmpty(value) )
	            {
	                value = DebitAccountBranchCode;
	            }
	            // IsProfileParamsChanged compares this value with the cached profile branch code,
	            // so changing it can mark the profile parameters as changed.
	            SetToUpperPropertyValue("IssuingBranch", ref m_issuingBranch, value);
	        }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.CmpBeneficiaryCode"/>
	    /// </summary>
	    [PropertyCategory(10)]
	    [TableBinding("PAYMENT", "BEN_CASH_CMP")]
	    public string CmpBeneficiaryCode
	    {
	        get { return m_cmpBeneficiaryCode; }
	        // Bound only to PAYMENT.BEN_CASH_CMP. No INTERNAT_TRANSFER column maps this value.
	        set { SetToUpperPropertyValue("CmpBeneficiaryCode", ref m_cmpBeneficiaryCode, value); }
	    }
	
        /// <summary>
		/// <see cref="IInternational.THPBeneficiaryCode"/>
		/// works with INTERNAT_TRANSFER table
		/// </summary>
        [TableBinding("INTERNAT_TRANSFER", "BENEFICIARY_CLIENT")]
        protected string THPBeneficiaryCodeInt
        {
            // Exposes m_thpBeneficiaryCode for the INTERNAT_TRANSFER.BENEFICIARY_CLIENT column and
            // reports changes under the Int name.
            get { return m_thpBeneficiaryCode; }
            set { SetToUpperPropertyValue("THPBeneficiaryCodeInt", ref m_thpBeneficiaryCode, value); }
        }
	
		/// <summary>
		/// Used in internapc but not in all contracts
		/// works with INTERNAT_TRANSFER table
		/// </summary>
		[TableBinding("INTERNAT_TRANSFER", "CLIENT_CODE")]
		public string THPPayeeCodeInt
		{
			// Public, unlike most Int properties here. It binds m_thpPayeeCode to
			// INTERNAT_TRANSFER.CLIENT_CODE through the upper-casing setter.
			get { return m_thpPayeeCode; }
			set { SetToUpperPropertyValue("THPPayeeCodeInt", ref m_thpPayeeCode, value); }
		}

        /// <summary>
        /// <see cref="IInternationalTransfer.CorrespondentBranchCode"/>
        /// </summary>
         [TableBinding("INTERNAT_TRANSFER", "OCC_BRANCH")]
        [PropertyCategory(10)]
        public string CorrespondentBranchCode
        {
            get { return m_correspondentBranchCode; }
            set { SetToUpperPropertyValue("CorrespondentBranchCode", ref m_correspondentBranchCode, value); }
        }


	    /// <summary>
	    /// <see cref="IInternationalTransfer.CorrespondentBICCode"/>
	    /// </summary>
	    [PropertyCategory(10)]
	    [TableBinding("INTERNAT_TRANSFER", "CORRESPONDENT")]
        public string CorrespondentBICCode
	    {
	        get { return m_correspondentBICCode; }
	        set { SetToUpperPropertyValue("CorrespondentBICCode", ref m_correspondentBICCode, value); }
	    }
	
	    #region Conversion
	    /// <summary>
	    /// <see cref="ITransferBranchProperties.Rate"/>
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "RATE")]
        [PropertyCategory(20)]
        public override decimal Rate
        {
            get { return m_rate; }
            // The getter returns m_rate directly, but the setter goes through SetRateValue instead
            // of SetPropertyValue. Every assignment through this property, including one driven by
            // the RATE binding, therefore takes that path.
            set { SetRateValue(value); }
        }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.AmountInTransactionCurrencyFlag"/>
	    /// </summary>
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "AMOUNT_FLAG", typeof(BoolPropertyConverter))]
	    [PropertyCategory(20)]
	    public bool AmountInTransactionCurrencyFlag
	    {
	        get { return m_amountInTransactionCurrencyFlag; }
	        // BoolPropertyConverter translates between the AMOUNT_FLAG column value and this bool.
	        // The other ConvertableTableBinding bool flags below use the same converter.
	        set { SetPropertyValue<bool>("AmountInTransactionCurrencyFlag", ref m_amountInTransactionCurrencyFlag, value); }
	    }

	    /// <summary>
	    /// Used For Database Operations Only
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "SELL_BY_DATE")]
	    public DateTime ValueDateInt
	    {
	        // Exposes the value date held in m_valueDate for the INTERNAT_TRANSFER.SELL_BY_DATE
	        // column.
	        get { return m_valueDate; }
	        set { SetPropertyValue<DateTime>("ValueDateInt", ref m_valueDate, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.DisbursementFlag"/>
	    /// </summary>
	    [PropertyCategory(20)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "CHARGE_FLAG", typeof(InternationalAllocationOfChargesPropertyConverter))]
	    public InternationalAllocationOfCharges DisbursementFlag
	    {
	        get { return m_disbursementFlag; }
	        set { SetPropertyValue("DisbursementFlag", ref m_disbursementFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.DisbursementAccount"/>
	    /// </summary>
	    [PropertyCategory(20)]
	    [TableBinding("PAYMENT", "CHARGE_ACC")]
	    public string DisbursementAccount
	    {
	        get { return m_disbursementAccount; }
	        set { SetToUpperPropertyValue("DisbursementAccount", ref m_disbursementAccount, value); }
	    }

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "CHARGE_ACC")]
        protected string DisbursementAccountInt
        {
            get { return m_disbursementAccount; }
            // Reports the change as "DisbursementAccount", the public property's name. A write
            // here is therefore announced the same way as one through the public setter, though it
            // skips the upper-casing.
            set { SetPropertyValue("DisbursementAccount", ref m_disbursementAccount, value); }
        }

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "R_CHARGE_ACC_ID")]
        [PropertyCategory(20)]
        public int? DisbursementAccountID
        {
            get { return m_disbursementAccountID; }
            // Nullable, so null is accepted as well as an ID. Nothing in this class keeps it in
            // step with the DisbursementAccount code.
            set { SetPropertyValue("DisbursementAccountID", ref m_disbursementAccountID, value); }
        }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.MethodOfPayment"/>
	    /// </summary>
	    [PropertyCategory(20)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "PAYMENT_MODE", typeof(InternationalMethodOfPaymentPropertyConverter))]
	    public InternationalMethodOfPayment MethodOfPayment
	    {
	        get { return m_methodOfPayment; }
	        set { SetPropertyValue("MethodOfPayment", ref m_methodOfPayment, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.CurrencyBuyFlag"/>
	    /// </summary>
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "CUR_PURCHASE_FLAG", typeof(BoolPropertyConverter))]
	    [PropertyCategory(20)]
	    public bool CurrencyBuyFlag
	    {
	        get { return m_currencyBuyFlag; }
	        set { SetPropertyValue<bool>("CurrencyBuyFlag", ref m_currencyBuyFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.CurrencyBuyReference"/>
	    /// </summary>
	    [PropertyCategory(20)]
	    [TableBinding("INTERNAT_TRANSFER", "CUR_PURCHASE_REF")]
	    public string CurrencyBuyReference
	    {
	        get { return m_currencyBuyReference; }
	        set { SetPropertyValue<string>("CurrencyBuyReference", ref m_currencyBuyReference, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.CurrencyBuyDate"/>
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "CUR_PURCHASE_DATE")]
	    [PropertyCategory(20)]
	    public DateTime? CurrencyBuyDate
	    {
	        get { return m_currencyBuyDate; }
	        // A null assignment is replaced with Database.DATETIME_DEF_VALUE_FOR_DBNULL before it
	        // reaches SetPropertyValue. Code that checks for a missing purchase date after a null
	        // was set must compare with that constant, not with null.
	        set { SetPropertyValue("CurrencyBuyDate", ref m_currencyBuyDate, (value == null) ? Database.DATETIME_DEF_VALUE_FOR_DBNULL : value); }
	    }
	    #endregion

	    /// <summary>
	    /// <see cref="Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces.IInternationalTransfer.Purpose2"/>
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "PURPOSE2")]
	    public string Purpose2
	    {
	        get { return m_purpose2; }
	        // Goes through the upper-casing setter. m_purpose2 is a public field, and writing it
	        // directly bypasses this setter.
	        set { SetToUpperPropertyValue("Purpose2", ref m_purpose2, value); }
	    }


	    #region Labels
	    /// <summary>
	    /// <see cref="IInternationalTransfer.PayeeReminderFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "PAID_WARN", typeof(BoolPropertyConverter))]
	    public bool PayeeReminderFlag
	    {
	        get { return m_payeeReminderFlag; }
	        // The payee reminder flag, mode and number are three independent columns. Nothing in
	        // this class clears the mode or number when the flag is set to false.
	        set { SetPropertyValue("PayeeReminderFlag", ref m_payeeReminderFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.PayeeReminderMode"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "PAID_WARN_MODE", typeof(ReminderModePropertyConverter))]
	    public ReminderMode PayeeReminderMode
	    {
	        get { return m_payeeReminderMode; }
	        // ReminderModePropertyConverter maps this enum to and from PAID_WARN_MODE. The bank
	        // reminder mode below uses the same converter for WARN_BANK_MODE.
	        set { SetPropertyValue("PayeeReminderMode", ref m_payeeReminderMode, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.PayeeReminderNumber"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [TableBinding("INTERNAT_TRANSFER", "PAID_WARN_CODE")]
        public string PayeeReminderNumber
	    {
	        get { return m_payeeReminderNumber; }
	        // Stored through plain SetPropertyValue, so no upper-casing is applied, unlike the
	        // code properties above.
	        set { SetPropertyValue("PayeeReminderNumber", ref m_payeeReminderNumber, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.PayeeBankReminderFlag"/>
        /// </summary>
	    [PropertyCategory(40)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "WARN_BANK_FLAG", typeof(BoolPropertyConverter))]
        public bool PayeeBankReminderFlag
	    {
	        get { return m_payeeBankReminderFlag; }
	        // The bank reminder flag, mode and number follow the same pattern as the payee
	        // reminder trio, with no cross-checks between them here.
	        set { SetPropertyValue("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.PayeeBankReminderMode"/>
        /// </summary>
	    [PropertyCategory(40)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "WARN_BANK_MODE", typeof(ReminderModePropertyConverter))]
        public ReminderMode PayeeBankReminderMode
	    {
	        get { return m_payeeBankReminderMode; }
	        set { SetPropertyValue("PayeeBankReminderMode", ref m_payeeBankReminderMode, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.PayeeBankReminderNumber"/>
        /// </summary>
	    [PropertyCategory(40)]
        [TableBinding("INTERNAT_TRANSFER", "WARN_BANK_CODE")]
        public string PayeeBankReminderNumber
	    {
	        get { return m_payeeBankReminderNumber; }
	        set { SetPropertyValue("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.ContractSettlementFlag"/>
        /// </summary>
	    [PropertyCategory(40)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "CONTRACT_PAY", typeof(BoolPropertyConverter))]
        public bool ContractSettlementFlag
	    {
	        get { return m_contractSettlementFlag; }
	        // This flag and the ones after it are plain bools stored through
	        // BoolPropertyConverter. This class enforces no rule that links one flag to another.
	        set { SetPropertyValue("ContractSettlementFlag", ref m_contractSettlementFlag, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.IntercompanyFlag"/>
        /// </summary>
        [ConvertableTableBinding("INTERNAT_TRANSFER", "INTRA_GROUP_PAY", typeof(BoolPropertyConverter))]
	    [PropertyCategory(40)]
        public bool IntercompanyFlag
	    {
	        get { return m_intercompanyFlag; }
	        set { SetPropertyValue("IntercompanyFlag", ref m_intercompanyFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.BeneficiaryIDRequiredFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "IDENT_FLAG", typeof(BoolPropertyConverter))]
	    public bool BeneficiaryIDRequiredFlag
	    {
	        get { return m_beneficiaryIDRequiredFlag; }
	        set { SetPropertyValue("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.ExclusiveSettlementFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "PAYM_EXC_FLAG", typeof(BoolPropertyConverter))]
	    public bool ExclusiveSettlementFlag
	    {
	        get { return m_exclusiveSettlementFlag; }
	        set { SetPropertyValue("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.PriorityFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "PRIORITY", typeof(BoolPropertyConverter))]
	    public bool PriorityFlag
	    {
	        get { return m_priorityFlag; }
	        set { SetPropertyValue("PriorityFlag", ref m_priorityFlag, value); }
	    }

        /// <summary>
        /// <see cref="IInternationalTransfer.NettingFlag"/>
        /// </summary>
        [ConvertableTableBinding("INTERNAT_TRANSFER", "SET_OFF_FLAG", typeof(BoolPropertyConverter))]
	    [PropertyCategory(40)]
        public bool NettingFlag
	    {
	        get { return m_nettingFlag; }
	        set { SetPropertyValue("NettingFlag", ref m_nettingFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.RTGSFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "RTGS_FLAG", typeof(BoolPropertyConverter))]
	    public bool RTGSFlag
	    {
	        get { return m_rtgsFlag; }
	        set { SetPropertyValue("RTGSFlag", ref m_rtgsFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.BilateralInstructionFlag"/>
	    /// </summary>
	    [PropertyCategory(40)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "INSTRUCTION_FLAG", typeof(BoolPropertyConverter))]
        public bool BilateralInstructionFlag
	    {
	        get { return m_bilateralInstructionFlag; }
            set { SetPropertyValue("BilateralInstructionFlag", ref m_bilateralInstructionFlag, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.BilateralInstructionText"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [TableBinding("INTERNAT_TRANSFER", "INSTRUCTION_TEXT")]
	    public string BilateralInstructionText
	    {
	        get { return m_bilateralInstructionText; }
	        // Kept independently of BilateralInstructionFlag. Text stays stored even when the flag
	        // is false.
	        set { SetPropertyValue<string>("BilateralInstructionText", ref m_bilateralInstructionText, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.Invoices"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE1", "Line1")]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE2", "Line2")]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE3", "Line3")]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE4", "Line4")]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE5", "Line5")]
	    [TableBinding("INTERNAT_TRANSFER", "INVOICE6", "Line6")]
	    [PropertyValidation(true, 4, "INVOICE1", AlphaNumericSpaceValidationType)]
	    [PropertyValidation(true, 4, "INVOICE2", AlphaNumericSpaceValidationType)]
	    [PropertyValidation(true, 4, "INVOICE3", AlphaNumericSpaceValidationType)]
	    [PropertyValidation(true, 4, "INVOICE4", AlphaNumericSpaceValidationType)]
	    [PropertyValidation(true, 4, "INVOICE5", AlphaNumericSpaceValidationType)]
	    [PropertyValidation(true, 4, "INVOICE6", AlphaNumericSpaceValidationType)]
	    public StringLines6 Invoices
	    {
	        // Read-only, so callers edit the lines through the returned StringLines6. The wrapper
	        // is built on first read with this entity passed to its constructor. The six
	        // TableBinding attributes above map its Line1 to Line6 onto INVOICE1 to INVOICE6, and
	        // each line has its own alphanumeric-and-space validation attribute.
	        get
	        {
	            if (m_invoices == null)
	                m_invoices = new StringLines6(this);
	            return m_invoices;
	        }
	    }

        /// <summary>
        /// Used for DB operations only
        /// works with INTERNAT_TRANSFER table
        /// TICKET_FLAG
        /// </summary>
        [PropertyCategory(50)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "TICKET_FLAG", typeof(BoolPropertyConverter))]
        protected bool TicketFlagInt
        {
            // Exposes the base m_ticketFlag for INTERNAT_TRANSFER.TICKET_FLAG and reports changes
            // as "TicketFlag".
            get { return m_ticketFlag;}
            set { SetPropertyValue("TicketFlag", ref m_ticketFlag, value); }
        }

        /// <summary>
        /// <see cref="IInternationalTransfer.ConfirmFlag"/>
        /// </summary>
        [PropertyCategory(50)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "CONFIRM_FLAG", typeof(BoolPropertyConverter))]
        public bool ConfirmFlag
        {
            get { return m_confirmFlag; }
            set { SetPropertyValue("ConfirmFlag", ref m_confirmFlag, value); }
        }

        /// <summary>
        /// <see cref="IInternationalTransfer.RemittanceFlag"/>
        /// </summary>
        [PropertyCategory(50)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "DEPOSIT_FLAG", typeof(BoolPropertyConverter))]
        public bool RemittanceFlag
        {
            get { return m_remittanceFlag; }
            set { SetPropertyValue("RemittanceFlag", ref m_remittanceFlag, value); }
        }

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "INTERNAT_TRANSFER_ID")]
        protected int InternationalTransferID
        {
            get { return m_internationalTransferID; }
            // Holds the INTERNAT_TRANSFER_ID column value. It is protected, so callers outside
            // this class and its subclasses cannot set it.
            set { SetPropertyValue("InternationalTransferID", ref m_internationalTransferID, value); }
        }
        #endregion
        #endregion Properties

	    #region Internal DB Operations Field
	    /// <summary>
	    /// Used For Database Operations Only
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "SITE_NUMBER")]
	    protected short SiteNumberInt
	    {
	        get { return m_siteNumber; }
	        // Maps the base m_siteNumber to INTERNAT_TRANSFER.SITE_NUMBER and reports the change
	        // as "SiteNumber". SetValidationStatus reads it through this property when filling the
	        // SEPA info.
	        set { SetPropertyValue("SiteNumber", ref m_siteNumber, value); }
	    }

	    /// <summary>
	    /// Used For Database Operations Only
	    /// </summary>
	    [TableBinding("INTERNAT_TRANSFER", "PAYMENT_CODE")]
	    protected string TransactionNumberInt
	    {
	        get { return m_transactionNumber; }
	        // Maps the base m_transactionNumber to the PAYMENT_CODE column and reports the change
	        // as "TransactionNumber".
	        set { SetPropertyValue("TransactionNumber", ref m_transactionNumber, value); }
	    }
	    #endregion

	    #region CorrespondentBankType

	    /// <summary>
	    /// <see cref="IInternationalTransfer.CorrespondentOccasionalFlag"/>
	    /// </summary>
	    [PropertyCategory(10)]
	    [ConvertableTableBinding("INTERNAT_TRANSFER", "OCC_FLAG", typeof(BoolPropertyConverter))]
	    public bool CorrespondentOccasionalFlag
	    {
	        get { return m_correspondentOccasionalFlag; }
	        // Bound to OCC_FLAG through BoolPropertyConverter. The correspondent branch and BIC
	        // codes above are stored regardless of this flag.
	        set { SetPropertyValue("CorrespondentOccasionalFlag", ref m_correspondentOccasionalFlag, value); }
	    }
	    #endregion

        #region BeneficiaryTHPType

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [PropertyCategory(10)]
        [ConvertableTableBinding("INTERNAT_TRANSFER", "BEN_THP_EXTRA_FLAG", typeof(BoolPropertyConverter))]
        protected bool BeneficiaryTHPOccasionalFlagInt
        {
            get { return m_beneficiaryTHPOccasionalFlag; }
            // Unlike the other setters, this assigns the field directly instead of calling
            // SetPropertyValue, so a write here bypasses whatever that method does for the other
            // properties.
            set { m_beneficiaryTHPOccasionalFlag = value; }
        }

        #endregion

        #region UDF
        /// <summary>
        /// ZU_01 to ZU_10 re-declare the base UDF properties to attach INTERNAT_TRANSFER column
        /// bindings. Each one forwards both get and set to the base member of the same name, so
        /// both declarations read and write one value.
        /// </summary>
        [TableBinding("INTERNAT_TRANSFER", "ZU_01")]
        [PropertyCategory(80)]
        public string ZU_01
        {
            get { return base.ZU_01; }
            set { base.ZU_01 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_02")]
        [PropertyCategory(80)]
        public string ZU_02
        {
            get { return base.ZU_02; }
            set { base.ZU_02 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_03")]
        [PropertyCategory(80)]
        public string ZU_03
        {
            get { return base.ZU_03; }
            set { base.ZU_03 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_04")]
        [PropertyCategory(80)]
        public string ZU_04
        {
            get { return base.ZU_04; }
            set { base.ZU_04 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_05")]
        [PropertyCategory(80)]
        public string ZU_05
        {
            get { return base.ZU_05; }
            set { base.ZU_05 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_06")]
        [PropertyCategory(80)]
        public string ZU_06
        {
            get { return base.ZU_06; }
            set { base.ZU_06 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_07")]
        [PropertyCategory(80)]
        public string ZU_07
        {
            get { return base.ZU_07; }
            set { base.ZU_07 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_08")]
        [PropertyCategory(80)]
        public string ZU_08
        {
            get { return base.ZU_08; }
            set { base.ZU_08 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_09")]
        [PropertyCategory(80)]
        public string ZU_09
        {
            get { return base.ZU_09; }
            set { base.ZU_09 = value; }
        }

        [TableBinding("INTERNAT_TRANSFER", "ZU_10")]
        [PropertyCategory(80)]
        public string ZU_10
        {
            get { return base.ZU_10; }
            set { base.ZU_10 = value; }
        }

        #endregion

        #region New properties

	    /// <summary>
	    /// <see cref="IInternationalTransfer.Purpose"/>
	    /// </summary>
	    [PropertyCategory(20)]
	    [ConvertableTableBinding("PAYMENT", "AIM", typeof(PurposeTypePropertyConverter))]
        public PurposeType Purpose
        {
            get { return m_purpose; }
            // Shares m_purpose and the change name "Purpose" with PurposeInt. Only the table
            // binding differs.
            set { SetPropertyValue("Purpose", ref m_purpose, value); }
        }

        /// <summary>
        /// Used For Database Operations Only
        /// </summary>
        [ConvertableTableBinding("INTERNAT_TRANSFER", "AIM", typeof(PurposeTypePropertyConverter))]
        public PurposeType PurposeInt
        {
            get { return m_purpose; }
            // Writes the same m_purpose under the same name as Purpose. When both the PAYMENT.AIM
            // and INTERNAT_TRANSFER.AIM bindings assign, the later assignment is the one kept.
            set { SetPropertyValue("Purpose", ref m_purpose, value); }
        }
        
	    /// <summary>
	    /// <see cref="IInternationalTransfer.Direct"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [TableBinding("INTERNAT_TRANSFER", "DIRECT_FLAG")]
	    public bool Direct
	    {
	        get { return m_direct; }
	        // Uses a plain TableBinding, not the BoolPropertyConverter used by most flags here, so
	        // DIRECT_FLAG is mapped without that converter.
	        set { SetPropertyValue<bool>("Direct", ref m_direct, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.BenefRef"/>
	    /// </summary>
	    [PropertyCategory(40)]
	    [TableBinding("INTERNAT_TRANSFER", "BENEF_REFER")]
	    public string BenefRef
	    {
	        get { return m_benefRef;}
	        set
	        {
	            // The incoming value is passed by ref to SetBeneficairyReference before it is
	            // stored. That method can therefore change it, and the property stores whatever
	            // comes back.
	            SetBeneficairyReference(ref value);
	            SetPropertyValue("BenefRef", ref m_benefRef, value);
	        }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.GoodsPurchase"/>
	    /// </summary>
	    [PropertyCategory(60)]
	    [TableBinding("INTERNAT_TRANSFER", "FINOPER_FLAG")]
	    public bool GoodsPurchase
	    {
	        get { return m_GoodsPurchase; }
	        // Also uses a plain TableBinding, so FINOPER_FLAG is mapped without
	        // BoolPropertyConverter.
	        set { SetPropertyValue("GoodsPurchase", ref m_GoodsPurchase, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.NIF"/>
	    /// </summary>
	    [PropertyCategory(60)]
	    [TableBinding("INTERNAT_TRANSFER", "NIF")]
	    public string NIF
	    {
	        get { return m_nif; }
	        // NIF, NOF and ISINCode are stored as given through SetPropertyValue, with no
	        // upper-casing or format check in this class.
	        set { SetPropertyValue("NIF", ref m_nif, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.NOF"/>
	    /// </summary>
	    [PropertyCategory(60)]
	    [TableBinding("INTERNAT_TRANSFER", "NOF")]
	    public string NOF
	    {
	        get { return m_nof; }
	        set { SetPropertyValue("NOF", ref m_nof, value); }
	    }

	    /// <summary>
	    /// <see cref="IInternationalTransfer.ISINCode"/>
	    /// </summary>
	    [PropertyCategory(60)]
	    [TableBinding("INTERNAT_TRANSFER", "ISIN_CODE")]
	    public string ISINCode
	    {
	        get
	        {
	            return m_isinCode;
	        }
	        set
	        {
	            SetPropertyValue("ISINCode", ref m_isinCode, value);
	        }
	    }

        #endregion

        #region Validators
	    /// <summary>
	    /// <see cref="InternationalValidator"/> for Internal Transfer
	    /// </summary>
	    public override IBaseValidator Validator
	    {
	        get
	        {
	            // Created on first read and cached for later reads. The getter returns an
	            // IBaseValidator, but the field keeps the concrete InternationalValidator.
	            if (m_Validator == null)
	            {
	                m_Validator = new InternationalValidator();
	            }
	            return m_Validator;
	        }
	    }


	    /// <summary>
	    /// <see cref="InternationalImportValidationSpecification"/>
	    /// </summary>
	    protected override Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications.Specification<IInternationalTransfer> Specification
	    {
	        get
	        {
	            // Same lazy pattern as Validator. The instance is typed as a Specification of
	            // IInternationalTransfer, which is what the base class expects from this override.
	            if (m_Specification == null)
	            {
	                m_Specification = new InternationalImportValidationSpecification();
	            }
	            return m_Specification;
	        }
	    }
	    #endregion

        /// <summary>
        /// Reports whether the cached profile filter in m_profileFilterParams no longer matches
        /// this entity. With nothing cached it returns false before the base check is consulted.
        /// Otherwise a base-level change wins, and then IssuingBranch and THPBeneficiaryCode are
        /// compared ordinally, so case and exact characters matter. For example, cached "ABC"
        /// against "ABD" is a change, and cached null against "" is also a change, because
        /// CompareOrdinal ranks null below any string.
        /// </summary>
        protected override bool IsProfileParamsChanged()
        {
            if (m_profileFilterParams == null) return false;
            if (base.IsProfileParamsChanged()) return true;
            return string.CompareOrdinal(m_profileFilterParams.BranchCode, IssuingBranch) != 0 ||
                   string.CompareOrdinal(m_profileFilterParams.ThpBeneficiaryCode, THPBeneficiaryCode) != 0;
        }


        protected override ThpProfileParams GetProfileParams()
	    {
	        // Starts from the base parameters and overwrites their BranchCode and
	        // ThpBeneficiaryCode with this entity's current values. These are the same two fields
	        // IsProfileParamsChanged compares, so the change check matches what is built here.
	        ThpProfileParams profParams = base.GetProfileParams();
	        profParams.BranchCode = IssuingBranch;
            profParams.ThpBeneficiaryCode = THPBeneficiaryCode;
	        return profParams;
	    }

        /// <summary>
        /// Populates <see cref="IBaseTransferEntity.SEPAaddInfo"/> if this is SEPA payment
        /// </summary>
        /// <param name="entity"><see cref="IBaseTransferEntity"/></param>
        public override void SetValidationStatus(IBaseTransferEntity entity)
        {
            // The base status is set first. The SEPA block runs only when IsSEPA holds,
            // IsFormatValid() passes, and the applicant, payer and issuing-branch entities are all
            // present. Because && short-circuits, IsFormatValid() is not called for non-SEPA
            // payments. In every other case SEPAaddInfo is set to null, so SEPA info from an
            // earlier call does not survive a failing check. The entity argument is used only by
            // the base call.
            base.SetValidationStatus(entity);
            if (IsSEPA && IsFormatValid() && ApplicantCodeEntity != null && PayerCodeEntity != null && IssuingBranchEntity != null)
            {
                // The site number comes from SiteNumberInt, which reads the same m_siteNumber that
                // is bound to INTERNAT_TRANSFER.SITE_NUMBER.
                SEPAaddInfo.SiteNumber = this.SiteNumberInt;
                SEPAaddInfo.DebitAccountBICcode = this.DebitAccountBICCode;
                // The credit-side BIC is taken from the payee bank, and the next line takes the
                // branch BIC from BranchBicCode.
                SEPAaddInfo.CreditAccountBICcode = this.PayeeBankBICCode;
                SEPAaddInfo.BranchAccountBICcode = this.BranchBicCode;
                SEPAaddInfo.ApplicantDescription = this.ApplicantDescription;
                // Descriptions are copied as they stand at this moment. Later changes to the
                // entity are not reflected until SetValidationStatus runs again.
                SEPAaddInfo.PayorDescription = this.PayerDescription;
                SEPAaddInfo.PayeeDescription = this.PayeeDescription;
            }
            else SEPAaddInfo = null;
        }

	    /// <summary>
	    /// Explicit IEntityValidation member that returns base.Warnings. It is reachable only
	    /// through an IEntityValidation reference.
	    /// </summary>
	    string IEntityValidation.Warnings { get { return base.Warnings; } }
	}
}
