/*
 * Holds a reusable template for domestic treasury transfers. Each public property maps to a column
 * of the CASH_MODEL table through TableBinding or ConvertableTableBinding attributes, and most
 * setters go through the base class helpers SetPropertyValue or SetToUpperPropertyValue.
 * InitializeTemplate copies a transfer's values into the template, and InitializeTransfer writes
 * them back onto a transfer, field by field and in the same order. TemplateCode and Description
 * belong only to the template; neither method copies them. A new persisted field therefore needs a
 * bound property here and a matching line in both copy methods.
 */
using System;
using System.Linq;

using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// Domestic template creation object
	/// </summary>
	[UdfTableBinding("CASH_MODEL")]
	public class DomesticTreasuryTemplate : BaseBaseEntityUdf, IBaseTransferTemplate<DomesticTreasuryTransfer>
	{
		/// <summary>
		/// Starts as String.Empty rather than null, so ApplicantCode reads as empty on a fresh
		/// template until InitializeTemplate or a load sets it.
		/// </summary>
		protected string m_applicantCode = String.Empty;
		protected string m_issuingBranch = String.Empty;

		public string srTransactionCode = SR.TransactionCode;
		public string srLinkNumber = SR.LinkNumber;

		/// <summary>
		/// Has no initializer, so CmpPayeeCode and CmpPayeeAccount are null on a new template,
		/// unlike the applicant code and branch fields above.
		/// </summary>
		protected string m_cmpPayeeCode;
		protected string m_cmpPayeeAccount;
        protected BankAccountEntity m_CmpPayeeAccountEntity;

		#region Populate and Save properties

		#region from TransferDescription

		private string m_transactionCode;
		[TableBinding("CASH_MODEL", "TRANSACTION_CODE")]
		public string TransactionCode
		{
			get { return m_transactionCode; }
			// Codes like this one are assigned through SetToUpperPropertyValue, while free-text
			// values use SetPropertyValue. Keep that split when adding fields, and keep the
			// property-name literal in step if the property is renamed.
			set { SetToUpperPropertyValue<string>("TransactionCode", ref m_transactionCode, value); }
		}

		private string m_linkNumber;
		[TableBinding("CASH_MODEL", "LINK_NUMBER")]
		public string LinkNumber
		{
			get { return m_linkNumber; }
			// LinkNumber goes through SetPropertyValue, not the upper-case helper, so the stored
			// value is whatever the caller passed.
			set { SetPropertyValue<string>("LinkNumber", ref m_linkNumber, value); }
		}

		private string m_payerCode;
		[TableBinding("CASH_MODEL", "CMP_CODE")]
		public string CompanyCode
		{
			get { return m_payerCode; }
			set { SetToUpperPropertyValue<string>("CompanyCode", ref m_payerCode, value); }
		}

		private string m_debitAccount = String.Empty;
		[TableBinding("CASH_MODEL", "ACC_CODE")]
		public string DebitAccount
		{
			get { return m_debitAccount; }
			set { SetToUpperPropertyValue("DebitAccount", ref m_debitAccount, value); }
		}

		/// <summary>
		/// Nullable, so a template can hold an account code in DebitAccount without a resolved
		/// R_ACCOUNT_ID. Both copy methods carry the code and the ID separately and never derive
		/// one from the other.
		/// </summary>
		private Int32? m_debitAccountID;
        [TableBinding("CASH_MODEL", "R_ACCOUNT_ID")]
		public int? DebitAccountID
		{
			get { return m_debitAccountID; }
			set { SetPropertyValue("DebitAccountID", ref m_debitAccountID, value); }
		}

		/// <summary>
		/// Protected, yet still bound to BENEFICIARY_CMP. Outside code reaches the value only
		/// through the two copy methods, which read and write it on the transfer.
		/// </summary>
		[TableBinding("CASH_MODEL", "BENEFICIARY_CMP")]
		protected string ApplicantCode
		{
			get { return m_applicantCode; }
			set { SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value); }
		}

		[TableBinding("CASH_MODEL", "BRANCH_CODE")]
		public string IssuingBranch
		{
			get { return m_issuingBranch; }
			// The branch uses SetPropertyValue rather than the upper-case helper used by the other
			// code fields.
			set { SetPropertyValue("IssuingBranch", ref m_issuingBranch, value); }
		}

        /// <summary>
        /// The three CmpPayee properties share the CC_TRANSFERT category and are copied together
        /// with their nullable account ID in both directions.
        /// </summary>
        [TableBinding("CASH_MODEL", "CASH_CMP")]
        [PropertyCategory(PropertiesCategory.CC_TRANSFERT)]
        public string CmpPayeeCode
        {
            get { return m_cmpPayeeCode; }
            set { SetToUpperPropertyValue("CmpPayeeCode", ref m_cmpPayeeCode, value); }
        }

        [TableBinding("CASH_MODEL", "CASH_ACC")]
        [PropertyCategory(PropertiesCategory.CC_TRANSFERT)]
        public string CmpPayeeAccount
        {
            get { return m_cmpPayeeAccount; }
            set { SetToUpperPropertyValue("CmpPayeeAccount", ref m_cmpPayeeAccount, value); }
        }

        private Int32? m_cmpPayeeAccountID;
        [TableBinding("CASH_MODEL", "R_CASH_ACCOUNT_ID")]
        [PropertyCategory(PropertiesCategory.CC_TRANSFERT)]
        public int? CmpPayeeAccountID
        {
            get { return m_cmpPayeeAccountID; }
            set { SetPropertyValue("CmpPayeeAccountID", ref m_cmpPayeeAccountID, value); }
        }

		/// <summary>
		/// A decimal with no initializer, so a template never given a rate stores 0 in RATE rather
		/// than an empty value.
		/// </summary>
		private decimal m_Rate;
		[TableBinding("CASH_MODEL", "RATE")]
		public decimal Rate
		{
			get { return m_Rate; }
			set { SetPropertyValue<decimal>("Rate", ref m_Rate, value); }
		}

		/// <summary>
		/// Enum-typed fields such as Purpose reach their column through a property converter named
		/// in ConvertableTableBinding rather than a plain TableBinding.
		/// </summary>
		protected PurposeType m_purpose;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "AIM", typeof(PurposeTypePropertyConverter))]
		public PurposeType Purpose
		{
			get { return m_purpose; }
			set { SetPropertyValue("Purpose", ref m_purpose, value); }
		}

		private DomesticAllocationOfCharges m_disbursementFlag;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "CHARGE_FLAG", typeof(DomesticAllocationOfChargesPropertyConverter))]
		public DomesticAllocationOfCharges DisbursementFlag
		{
			get { return m_disbursementFlag; }
			set { SetPropertyValue("DisbursementFlag", ref m_disbursementFlag, value); }
		}

		private DomesticMethodOfPayment m_methodOfPayment;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "PAYMENT_MODE", typeof(DomesticMethodOfPaymentPropertyConverter))]
		public DomesticMethodOfPayment MethodOfPayment
		{
			get { return m_methodOfPayment; }
			set { SetPropertyValue("MethodOfPayment", ref m_methodOfPayment, value); }
		}

		private string m_currencyCode;
		[TableBinding("CASH_MODEL", "CUR_CODE")]
		public string CurrencyCode
		{
			get { return m_currencyCode; }
			set { SetToUpperPropertyValue("CurrencyCode", ref m_currencyCode, value); }
		}

		/// <summary>
		/// Set to the local time when the object is built. A template created but never initialized
		/// from a transfer therefore carries its creation time into SELL_BY_DATE.
		/// </summary>
		protected DateTime m_valueDate = DateTime.Now;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[TableBinding("CASH_MODEL", "SELL_BY_DATE")]
		public DateTime ValueDate
		{
			get { return m_valueDate; }
			set { SetPropertyValue("ValueDate", ref m_valueDate, value); }
		}

		/// <summary>
		/// The four reason lines each bind to their own PURPOSE_LINE column; the third TableBinding
		/// argument names the sub-property. Each line also has a MaxLength validation of 35.
		/// </summary>
		private StringLines4 m_reasons;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[PropertyValidation(true, ValidationType.MaxLength, "Line1", 35), PropertyValidation(true, ValidationType.MaxLength, "Line2", 35), PropertyValidation(true, ValidationType.MaxLength, "Line3", 35), PropertyValidation(true, ValidationType.MaxLength, "Line4", 35)]
		[TableBinding("CASH_MODEL", "PURPOSE_LINE1", "Line1"), TableBinding("CASH_MODEL", "PURPOSE_LINE2", "Line2"), TableBinding("CASH_MODEL", "PURPOSE_LINE3", "Line3"), TableBinding("CASH_MODEL", "PURPOSE_LINE4", "Line4")]
		public StringLines4 Reasons
		{
			// Created on first read with this template passed as owner, and there is no setter.
			// Callers fill the lines in place instead of replacing the object, which is how both
			// copy methods use it.
			get { return m_reasons ?? (m_reasons = new StringLines4(this)); }
		}

		private string m_budgetCode;
		[PropertyCategory(PropertiesCategory.DT_TRANSFERT)]
		[TableBinding("CASH_MODEL", "BUDGET_CODE")]
		public string BudgetCode
		{
			get { return m_budgetCode; }
			set { SetToUpperPropertyValue("BudgetCode", ref m_budgetCode, value); }
		}

		private string m_countryCode;
		[PropertyCategory(PropertiesCategory.DTF_TRANSFERT)]
		[TableBinding("CASH_MODEL", "COUNTRY_CODE")]
		public string CountryCode
		{
			get { return m_countryCode; }
			set { SetToUpperPropertyValue("CountryCode", ref m_countryCode, value); }
		}

		private string m_economicCode;
		[PropertyCategory(PropertiesCategory.DTF_TRANSFERT)]
		[TableBinding("CASH_MODEL", "ECO_CODE")]
		public string EconomicCode
		{
			get { return m_economicCode; }
			set { SetToUpperPropertyValue("EconomicCode", ref m_economicCode, value); }
		}

		/// <summary>
		/// Three lines bound to VARIOUS_LINE1..3. Unlike Reasons, they carry no PropertyValidation
		/// attributes, so no length rule is declared here.
		/// </summary>
		private StringLines3 m_freeText;
		[TableBinding("CASH_MODEL", "VARIOUS_LINE1", "Line1"), TableBinding("CASH_MODEL", "VARIOUS_LINE2", "Line2"), TableBinding("CASH_MODEL", "VARIOUS_LINE3", "Line3")]
		public StringLines3 FreeText
		{
			// Built lazily on first read with this template as owner, the same way as Reasons and
			// Invoices.
			get { return m_freeText ?? (m_freeText = new StringLines3(this)); }
		}

		/// <summary>
		/// Flags are stored through BoolPropertyConverter, so the column holds the converter's
		/// representation rather than a raw bool.
		/// </summary>
		private bool m_payeeReminderFlag;
		[PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "PAID_WARN", typeof(BoolPropertyConverter))]
		public bool PayeeReminderFlag
		{
			get { return m_payeeReminderFlag; }
			set { SetPropertyValue<bool>("PayeeReminderFlag", ref m_payeeReminderFlag, value); }
		}

        /// <summary>
        /// The payee reminder is split into three bound fields: flag, mode and number. The copy
        /// methods carry each one independently, with no check that the mode or number fits the
        /// flag.
        /// </summary>
        private ReminderMode m_payeeReminderMode;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
        [ConvertableTableBinding("CASH_MODEL", "PAID_WARN_MODE", typeof(ReminderModePropertyConverter))]
        public ReminderMode PayeeReminderMode
        {
            get { return m_payeeReminderMode; }
            set { SetPropertyValue<ReminderMode>("PayeeReminderMode", ref m_payeeReminderMode, value); }
        }

        private string m_payeeReminderNumber;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
        [TableBinding("CASH_MODEL", "PAID_WARN_CODE")]
        public string PayeeReminderNumber
        {
            get { return m_payeeReminderNumber; }
            set { SetPropertyValue("PayeeReminderNumber", ref m_payeeReminderNumber, value); }
        }

		/// <summary>
		/// These three fields mirror the payee reminder trio for the payee's bank, bound to the
		/// WARN_BANK_* columns.
		/// </summary>
		private bool m_payeeBankReminderFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "WARN_BANK_FLAG", typeof(BoolPropertyConverter))]
		public bool PayeeBankReminderFlag
		{
			get { return m_payeeBankReminderFlag; }
			set { SetPropertyValue<bool>("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value); }
		}

		private ReminderMode m_payeeBankReminderMode;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "WARN_BANK_MODE", typeof(ReminderModePropertyConverter))]
		public ReminderMode PayeeBankReminderMode
		{
			get { return m_payeeBankReminderMode; }
			set { SetPropertyValue<ReminderMode>("PayeeBankReminderMode", ref m_payeeBankReminderMode, value); }
		}

		private string m_payeeBankReminderNumber;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[TableBinding("CASH_MODEL", "WARN_BANK_CODE")]
		public string PayeeBankReminderNumber
		{
			get { return m_payeeBankReminderNumber; }
			set { SetPropertyValue<string>("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value); }
		}

		/// <summary>
		/// Each of the option flags from here to RTGSFlag defaults to false on a new template and
		/// is copied one-for-one by both methods.
		/// </summary>
		private bool m_contractSettlementFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "CONTRACT_PAY", typeof(BoolPropertyConverter))]
		public bool ContractSettlementFlag
		{
			get { return m_contractSettlementFlag; }
			set { SetPropertyValue<bool>("ContractSettlementFlag", ref m_contractSettlementFlag, value); }
		}

		private bool m_intercompanyFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "INTRA_GROUP_PAY", typeof(BoolPropertyConverter))]
		public bool IntercompanyFlag
		{
			get { return m_intercompanyFlag; }
			set { SetPropertyValue<bool>("IntercompanyFlag", ref m_intercompanyFlag, value); }
		}

		private bool m_beneficiaryIDRequiredFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "IDENT_NEEDED_FLAG", typeof(BoolPropertyConverter))]
		public bool BeneficiaryIDRequiredFlag
		{
			get { return m_beneficiaryIDRequiredFlag; }
			set { SetPropertyValue("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value); }
		}

		private bool m_exclusiveSettlementFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "PAYMENT_EXC_FLAG", typeof(BoolPropertyConverter))]
		public bool ExclusiveSettlementFlag
		{
			get { return m_exclusiveSettlementFlag; }
			set { SetPropertyValue("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value); }
		}

		/// <summary>
		/// Seven invoice lines bound to INVOICE1..7, created lazily like the other line groups and
		/// carrying no length validation.
		/// </summary>
		private StringLines7 m_invoices;
		[TableBinding("CASH_MODEL", "INVOICE1", "Line1"), TableBinding("CASH_MODEL", "INVOICE2", "Line2"), TableBinding("CASH_MODEL", "INVOICE3", "Line3"), TableBinding("CASH_MODEL", "INVOICE4", "Line4"), TableBinding("CASH_MODEL", "INVOICE5", "Line5"), TableBinding("CASH_MODEL", "INVOICE6", "Line6"), TableBinding("CASH_MODEL", "INVOICE7", "Line7")]
		public StringLines7 Invoices
		{
			get { return m_invoices ?? (m_invoices = new StringLines7(this)); }
		}

		private bool m_priorityFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "PRIORITY", typeof(BoolPropertyConverter))]
		public bool PriorityFlag
		{
			get { return m_priorityFlag; }
			set { SetPropertyValue<bool>("PriorityFlag", ref m_priorityFlag, value); }
		}

		private bool m_RTGSFlag;
        [PropertyCategory(PropertiesCategory.OPT_TRANSFERT)]
		[ConvertableTableBinding("CASH_MODEL", "RTGS_FLAG", typeof(BoolPropertyConverter))]
		public bool RTGSFlag
		{
			get { return m_RTGSFlag; }
			set { SetPropertyValue<bool>("RTGSFlag", ref m_RTGSFlag, value); }
		}

        /// <summary>
        /// Each ZU property hides the base member with new and forwards to it. This attaches the
        /// CASH_MODEL binding and CC_SYSTEME category without adding separate storage, so base and
        /// derived access see the same value.
        /// </summary>
        [TableBinding("CASH_MODEL", "ZU_01")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_01 { get => base.ZU_01; set => base.ZU_01 = value; }
        [TableBinding("CASH_MODEL", "ZU_02")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_02 { get => base.ZU_02; set => base.ZU_02 = value; }
        [TableBinding("CASH_MODEL", "ZU_03")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_03 { get => base.ZU_03; set => base.ZU_03 = value; }
        [TableBinding("CASH_MODEL", "ZU_04")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_04 { get => base.ZU_04; set => base.ZU_04 = value; }
        [TableBinding("CASH_MODEL", "ZU_05")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_05 { get => base.ZU_05; set => base.ZU_05 = value; }
        [TableBinding("CASH_MODEL", "ZU_06")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_06 { get => base.ZU_06; set => base.ZU_06 = value; }
        [TableBinding("CASH_MODEL", "ZU_07")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_07 { get => base.ZU_07; set => base.ZU_07 = value; }
        [TableBinding("CASH_MODEL", "ZU_08")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_08 { get => base.ZU_08; set => base.ZU_08 = value; }
        [TableBinding("CASH_MODEL", "ZU_09")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_09 { get => base.ZU_09; set => base.ZU_09 = value; }
        [TableBinding("CASH_MODEL", "ZU_10")]
        [PropertyCategory(PropertiesCategory.CC_SYSTEME)]
        public new string ZU_10 { get => base.ZU_10; set => base.ZU_10 = value; }

		#endregion

		/// <summary>
		/// The template's own key in MODEL_CODE. Neither copy method touches it, so it must be set
		/// separately before a template built from a transfer is saved.
		/// </summary>
		private string m_TemplateCode;
		[TableBinding("CASH_MODEL", "MODEL_CODE")]
		public string TemplateCode
		{
			get { return m_TemplateCode; }
			set { SetToUpperPropertyValue<string>("TemplateCode", ref m_TemplateCode, value); }
		}

		/// <summary>
		/// Not copied to or from a transfer, so describing a template never changes the transfers
		/// created from it.
		/// </summary>
		private string m_Description;
		[TableBinding("CASH_MODEL", "DESCRIPTION")]
		public string Description
		{
			get { return m_Description; }
			set { SetPropertyValue<string>("Description", ref m_Description, value); }
		}

		#endregion

		#region Populate

		/// <summary>
		/// Fills this template from an existing transfer. Unlike InitializeTransfer, there is no
		/// null check, so a null transfer throws NullReferenceException on the first assignment and
		/// leaves the template unchanged.
		/// </summary>
		public void InitializeTemplate(DomesticTreasuryTransfer transfer)
		{
			// Every value goes through the property setters, so the upper-case and change handling
			// of each setter applies to the copied value just as it would to user input.
			CurrencyCode = transfer.CurrencyCode;
			TransactionCode = transfer.TransactionCode;
			ApplicantCode = transfer.ApplicantCode;
			DebitAccount = transfer.DebitAccount;
			// Reasons are copied line by line rather than by reference. The template's Reasons
			// object stays owned by the template, and later edits to the transfer do not reach it.
			Reasons.Line1 = transfer.Reasons.Line1;
			Reasons.Line2 = transfer.Reasons.Line2;
            Reasons.Line3 = transfer.Reasons.Line3;
			Reasons.Line4 = transfer.Reasons.Line4;
			BudgetCode = transfer.BudgetCode;
			CountryCode = transfer.CountryCode;
			EconomicCode = transfer.EconomicCode;
			FreeText.Line1 = transfer.FreeText.Line1;
			FreeText.Line2 = transfer.FreeText.Line2;
			// The third free-text line is read from the transfer's FreeText3 property, not from
			// FreeText.Line3. InitializeTransfer writes the same FreeText3 property, so a round
			// trip keeps the value.
			FreeText.Line3 = transfer.FreeText3;
			// Invoices are copied line by line for the same ownership reason as Reasons. All seven
			// lines are assigned, so empty lines on the transfer also overwrite the template.
			Invoices.Line1 = transfer.Invoices.Line1;
			Invoices.Line2 = transfer.Invoices.Line2;
			Invoices.Line3 = transfer.Invoices.Line3;
			Invoices.Line4 = transfer.Invoices.Line4;
			Invoices.Line5 = transfer.Invoices.Line5;
			Invoices.Line6 = transfer.Invoices.Line6;
			Invoices.Line7 = transfer.Invoices.Line7;
			CompanyCode = transfer.CompanyCode;
			IssuingBranch = transfer.IssuingBranch;
			Rate = transfer.Rate;
			ValueDate = transfer.ValueDate;
			Purpose = transfer.Purpose;
			DisbursementFlag = transfer.DisbursementFlag;
			MethodOfPayment = transfer.MethodOfPayment;
			PayeeReminderFlag = transfer.PayeeReminderFlag;
			PayeeReminderMode = transfer.PayeeReminderMode;
			PayeeReminderNumber = transfer.PayeeReminderNumber;
			PayeeBankReminderFlag = transfer.PayeeBankReminderFlag;
			PayeeBankReminderMode = transfer.PayeeBankReminderMode;
			PayeeBankReminderNumber = transfer.PayeeBankReminderNumber;
			ContractSettlementFlag = transfer.ContractSettlementFlag;
			IntercompanyFlag = transfer.IntercompanyFlag;
			BeneficiaryIDRequiredFlag = transfer.BeneficiaryIDRequiredFlag;
			ExclusiveSettlementFlag = transfer.ExclusiveSettlementFlag;
			LinkNumber = transfer.LinkNumber;
			CmpPayeeCode = transfer.CmpPayeeCode;
			CmpPayeeAccount = transfer.CmpPayeeAccount;
			// Both account IDs are copied as nullable values, so a null ID on the transfer clears
			// any ID the template held before.
			DebitAccountID = transfer.DebitAccountID;
			CmpPayeeAccountID = transfer.CmpPayeeAccountID;
			PriorityFlag = transfer.PriorityFlag;
			RTGSFlag = transfer.RTGSFlag;
			// Assigning through the hiding ZU properties stores the values in the base fields
			// shared with the transfer-facing base members.
			ZU_01 = transfer.ZU_01;
			ZU_02 = transfer.ZU_02;
			ZU_03 = transfer.ZU_03;
			ZU_04 = transfer.ZU_04;
			ZU_05 = transfer.ZU_05;
			ZU_06 = transfer.ZU_06;
			ZU_07 = transfer.ZU_07;
			ZU_08 = transfer.ZU_08;
			ZU_09 = transfer.ZU_09;
			ZU_10 = transfer.ZU_10;
		}

		#endregion

		#region Save

		/// <summary>
		/// Applies this template to a transfer by assigning each template value onto it, in the
		/// same order as InitializeTemplate. Fields not listed, such as amounts or beneficiaries
		/// held only by the transfer, are left as they were.
		/// </summary>
		public void InitializeTransfer(DomesticTreasuryTransfer transfer)
		{
			// A null transfer makes the method return silently instead of throwing, so callers get
			// no signal that nothing was applied.
			if (transfer == null)
			{
				return;
			}

			transfer.CurrencyCode = CurrencyCode;
			transfer.TransactionCode = TransactionCode;
			transfer.ApplicantCode = ApplicantCode;
			transfer.DebitAccount = DebitAccount;
			// The template's Reasons getter creates the line object if needed, so a template that
			// never had reasons writes its default line values onto the transfer.
			transfer.Reasons.Line1 = Reasons.Line1;
			transfer.Reasons.Line2 = Reasons.Line2;
			transfer.Reasons.Line3 = Reasons.Line3;
			transfer.Reasons.Line4 = Reasons.Line4;
			transfer.BudgetCode = BudgetCode;
			transfer.CountryCode = CountryCode;
			transfer.EconomicCode = EconomicCode;
			transfer.FreeText.Line1 = FreeText.Line1;
			transfer.FreeText.Line2 = FreeText.Line2;
			// Writes the third free-text line to the transfer's FreeText3 property, matching the
			// property InitializeTemplate reads from.
			transfer.FreeText3 = FreeText.Line3;
			transfer.Invoices.Line1 = Invoices.Line1;
			transfer.Invoices.Line2 = Invoices.Line2;
			transfer.Invoices.Line3 = Invoices.Line3;
			transfer.Invoices.Line4 = Invoices.Line4;
			transfer.Invoices.Line5 = Invoices.Line5;
			transfer.Invoices.Line6 = Invoices.Line6;
			transfer.Invoices.Line7 = Invoices.Line7;
			transfer.CompanyCode = CompanyCode;
			transfer.IssuingBranch = IssuingBranch;
			transfer.Rate = Rate;
			// The value date is copied as stored. A template saved earlier hands its old date to
			// the new transfer unless the caller changes it afterwards.
			transfer.ValueDate = ValueDate;
			transfer.Purpose = Purpose;
			transfer.DisbursementFlag = DisbursementFlag;
			transfer.MethodOfPayment = MethodOfPayment;
			transfer.PayeeReminderFlag = PayeeReminderFlag;
			transfer.PayeeReminderMode = PayeeReminderMode;
			transfer.PayeeReminderNumber = PayeeReminderNumber;
			transfer.PayeeBankReminderFlag = PayeeBankReminderFlag;
			transfer.PayeeBankReminderMode = PayeeBankReminderMode;
			transfer.PayeeBankReminderNumber = PayeeBankReminderNumber;
			transfer.ContractSettlementFlag = ContractSettlementFlag;
			transfer.IntercompanyFlag = IntercompanyFlag;
			transfer.BeneficiaryIDRequiredFlag = BeneficiaryIDRequiredFlag;
			transfer.ExclusiveSettlementFlag = ExclusiveSettlementFlag;
			transfer.LinkNumber = LinkNumber;
			transfer.CmpPayeeCode = CmpPayeeCode;
			transfer.CmpPayeeAccount = CmpPayeeAccount;
			// The account IDs are copied as they are and not re-resolved from the account codes,
			// so a stale ID in the template passes straight to the transfer.
			transfer.DebitAccountID = DebitAccountID;
			transfer.CmpPayeeAccountID = CmpPayeeAccountID;
			transfer.PriorityFlag = PriorityFlag;
			transfer.RTGSFlag = RTGSFlag;
			// The ten ZU values are copied last. As with every other field here, a null in the
			// template overwrites whatever the transfer held.
			transfer.ZU_01 = ZU_01;
			transfer.ZU_02 = ZU_02;
			transfer.ZU_03 = ZU_03;
			transfer.ZU_04 = ZU_04;
			transfer.ZU_05 = ZU_05;
			transfer.ZU_06 = ZU_06;
			transfer.ZU_07 = ZU_07;
			transfer.ZU_08 = ZU_08;
			transfer.ZU_09 = ZU_09;
			transfer.ZU_10 = ZU_10;
		}

		#endregion
	}
}
