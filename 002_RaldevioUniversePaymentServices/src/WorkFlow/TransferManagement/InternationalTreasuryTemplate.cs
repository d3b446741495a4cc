/*
 * Holds a reusable set of international treasury transfer settings, each property bound to a
 * column of the INTRAGRP_MODEL table through TableBinding or ConvertableTableBinding attributes.
 * Data moves in two directions: InitializeTemplate copies a transfer's values into this object,
 * and InitializeTransfer writes this object's values onto a transfer. Every property setter calls
 * the base class's SetPropertyValue or SetToUpperPropertyValue instead of assigning its field. The
 * two line-group properties, Reasons and FreeText, are created lazily on first read. TemplateCode
 * and Description belong to the template alone, and neither copy method touches them.
 */
using System;

using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;

using Raldevio.Universe.Payment.Core.Services.CommonElements;

using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;

using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// Implements IBaseTransferTemplate for InternationalTreasuryTransfer, so InitializeTemplate
	/// and InitializeTransfer make up its contract. The base class BaseBaseEntityUdf supplies the
	/// property setters and the storage behind ZU_01 to ZU_10.
	/// </summary>
	public class InternationalTreasuryTemplate : BaseBaseEntityUdf, IBaseTransferTemplate<InternationalTreasuryTransfer>
	{
		#region SR

		/// <summary>
		/// Public instance fields filled from the SR values when an instance is constructed;
		/// nothing else in this class reads them.
		/// </summary>
		public string srTransactionCode = SR.TransactionCode;
		public string srLinkNumber = SR.LinkNumber;

		#endregion

		#region Fields

        /// <summary>
        /// Backing fields. Properties never assign them directly but pass them by ref to the base
        /// setters. Fields without an initializer start as null, zero or false.
        /// </summary>
        protected string m_cmpPayeeCode;
		protected string m_cmpPayeeAccount;
		private string m_transactionCode;
		private string m_linkNumber;
        private string m_CompanyCode;

	    /// <summary>
	    /// Starts as an empty string rather than null, as do the issuing branch and debit account
	    /// fields, so these read as empty before any value is set.
	    /// </summary>
	    protected string m_applicantCode = string.Empty;

	    protected string m_issuingBranch = string.Empty;

	    private string m_debitAccount = string.Empty;
	    /// <summary>
	    /// Nullable ids sit beside their account code strings; a null id means none has been set.
	    /// The code and the id are copied separately by both copy methods.
	    /// </summary>
	    private System.Nullable<int> m_debitAccountID;

        private System.Nullable<int> mCmpPayeeAccountId;

	    protected string mCmpBeneficiaryCode;

	    private bool mCorrespondentOccasionalFlag;
		private string mCorrespondentBranchCode = string.Empty;
		private string mCorrespondentBicCode = string.Empty;

		private string mCurrencyCode;

		private StringLines4 mReasons;
		private string mBudgetCode;
		private string mCountryCode;
		private string mEconomicCode;
		private StringLines2 mFreeText;

		private decimal mRate;

		private InternationalAllocationOfCharges mDisbursementFlag;
	    protected string mDisbursementAccount;
		private System.Nullable<int> mDisbursementAccountId;

		private InternationalMethodOfPayment mMethodOfPayment;

		protected PurposeType m_purpose;

		private bool mCurrencyBuyFlag;
		private string mCurrencyBuyReference;
		private DateTime? mCurrencyBuyDate;

		private bool mPayeeReminderFlag;
		private ReminderMode mPayeeReminderMode;
		private string mPayeeReminderNumber;

		private bool mPayeeBankReminderFlag;
		private ReminderMode mPayeeBankReminderMode;
		private string mPayeeBankReminderNumber;

		private bool mContractSettlementFlag;
		private bool mIntercompanyFlag;
		private bool mBeneficiaryIdRequiredFlag;
		private bool mExclusiveSettlementFlag;
		private bool mPriorityFlag;
		private bool mNettingFlag;
		private bool mRtgsFlag;
		private bool mBilateralInstructionFlag;
		private string mBilateralInstructionText;

	    /// <summary>
	    /// Initialised from the local clock at construction, so a template that is never filled
	    /// carries its creation moment as the value date.
	    /// </summary>
	    protected DateTime mValueDate = DateTime.Now;
		private string mTemplateCode;
		private string mDescription;
        
		#endregion

		#region Construction

		#endregion

		#region Properties

		#region common elements
		/// <summary>
		/// Code values like this one are set through SetToUpperPropertyValue, while references,
		/// free text and numbers such as LinkNumber, Rate and the reminder numbers use
		/// SetPropertyValue. The first argument repeats the property name.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "TRANSACTION_CODE")]
		public string TransactionCode
		{
			get { return m_transactionCode; }
			set { SetToUpperPropertyValue("TransactionCode", ref m_transactionCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "LINK_NUMBER")]
		public string LinkNumber
		{
			get { return m_linkNumber; }
			set { SetPropertyValue("LinkNumber", ref m_linkNumber, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "CMP_CODE")]
		public string CompanyCode
		{
			get { return m_CompanyCode; }
			set { SetToUpperPropertyValue("CompanyCode", ref m_CompanyCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "ACC_CODE")]
		public string DebitAccount
		{
			get { return m_debitAccount; }
			set { SetToUpperPropertyValue("DebitAccount", ref m_debitAccount, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "R_ACCOUNT_ID")]
		public System.Nullable<int> DebitAccountID
		{
			get { return m_debitAccountID; }
			set { SetPropertyValue("DebitAccountID", ref m_debitAccountID, value); }
		}

		/// <summary>
		/// Protected, unlike its neighbours, yet bound to the BENEFICIARY_CMP column. Code outside
		/// this class and its subclasses reaches it only through the two copy methods.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "BENEFICIARY_CMP")]
		protected string ApplicantCode
		{
			get { return m_applicantCode; }
			set { SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "BRANCH_CODE")]
		public string IssuingBranch
		{
			get { return m_issuingBranch; }
			set { SetPropertyValue("IssuingBranch", ref m_issuingBranch, value); }
		}

        /// <summary>
        /// PropertyCategory groups the properties: 10 for the payee and correspondent fields, 20
        /// for the international settlement fields, and 40 for the reminder and flag fields.
        /// </summary>
        [PropertyCategory(10)]
        [TableBinding("INTRAGRP_MODEL", "CASH_CMP")]
        public string CmpPayeeCode
        {
            get { return m_cmpPayeeCode; }
            set { SetToUpperPropertyValue("CmpPayeeCode", ref m_cmpPayeeCode, value); }
        }

        [PropertyCategory(10)]
		[TableBinding("INTRAGRP_MODEL", "CASH_ACC")]
		public string CmpPayeeAccount
		{
			get { return m_cmpPayeeAccount; }
			set { SetToUpperPropertyValue("CmpPayeeAccount", ref m_cmpPayeeAccount, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "R_CASH_ACCOUNT_ID")]
		[PropertyCategory(10)]
		public System.Nullable<int> CmpPayeeAccountID
		{
			get { return mCmpPayeeAccountId; }
			set { SetPropertyValue("CmpPayeeAccountID", ref mCmpPayeeAccountId, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "BEN_CASH_CMP")]
		public string CmpBeneficiaryCode
		{
			get { return mCmpBeneficiaryCode; }
			set { SetToUpperPropertyValue("CmpBeneficiaryCode", ref mCmpBeneficiaryCode, value); }
		}

		/// <summary>
		/// The column goes through BoolPropertyConverter, so its stored value is converted to and
		/// from bool rather than read directly; every flag property below uses the same converter.
		/// </summary>
		[ConvertableTableBinding("INTRAGRP_MODEL", "OCC_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(10)]
		public bool CorrespondentOccasionalFlag
		{
			get { return mCorrespondentOccasionalFlag; }
			set { SetPropertyValue("CorrespondentOccasionalFlag", ref mCorrespondentOccasionalFlag, value); }
		}
		
        [TableBinding("INTRAGRP_MODEL", "OCC_BRANCH")]
		public string CorrespondentBranchCode
		{
			get { return mCorrespondentBranchCode; }
			set { SetToUpperPropertyValue("CorrespondentBranchCode", ref mCorrespondentBranchCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "CORRESPONDENT")]
		public string CorrespondentBICCode
		{
			get { return mCorrespondentBicCode; }
			set { SetToUpperPropertyValue("CorrespondentBICCode", ref mCorrespondentBicCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "CUR_CODE")]
		public string CurrencyCode
		{
			get { return mCurrencyCode; }
			set { SetToUpperPropertyValue("CurrencyCode", ref mCurrencyCode, value); }
		}

		/// <summary>
		/// Bound to SELL_BY_DATE. It is a plain DateTime, so unlike CurrencyBuyDate it can never
		/// hold null.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "SELL_BY_DATE")]
		public DateTime ValueDate
		{
			get { return mValueDate; }
			set { SetPropertyValue("ValueDate", ref mValueDate, value); }
		}

		/// <summary>
		/// One property spread over four columns. The third attribute argument names the
		/// StringLines4 member, Line1 to Line4, that each column feeds.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "PURPOSE_LINE2", "Line2")]
		[TableBinding("INTRAGRP_MODEL", "PURPOSE_LINE1", "Line1")]
		[TableBinding("INTRAGRP_MODEL", "PURPOSE_LINE3", "Line3")]
		[TableBinding("INTRAGRP_MODEL", "PURPOSE_LINE4", "Line4")]
		public StringLines4 Reasons
		{
			get
			{
				// Created on first read with this template passed as owner, then reused. There is
				// no setter, so callers change the lines but never replace the object.
				return mReasons ?? (mReasons = new StringLines4(this));
			}
		}

		[TableBinding("INTRAGRP_MODEL", "BUDGET_CODE")]
		public string BudgetCode
		{
			get { return mBudgetCode; }
			set { SetToUpperPropertyValue("BudgetCode", ref mBudgetCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "COUNTRY_CODE")]
		public string CountryCode
		{
			get { return mCountryCode; }
			set { SetToUpperPropertyValue("CountryCode", ref mCountryCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "ECO_CODE")]
		public string EconomicCode
		{
			get { return mEconomicCode; }
			set { SetToUpperPropertyValue("EconomicCode", ref mEconomicCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "VARIOUS_LINE1", "Line1")]
		[TableBinding("INTRAGRP_MODEL", "VARIOUS_LINE2", "Line2")]
		public StringLines2 FreeText
		{
			get
			{
				// Same lazy creation as Reasons, with two lines instead of four.
				return mFreeText ?? (mFreeText = new StringLines2(this));
			}
		}

		[TableBinding("INTRAGRP_MODEL", "RATE")]
		public decimal Rate
		{
			get { return mRate; }
			set { SetPropertyValue("Rate", ref mRate, value); }
		}
		#endregion

		#region international
		/// <summary>
		/// Enum columns each have their own converter type, as do MethodOfPayment, Purpose and the
		/// two reminder modes.
		/// </summary>
		[ConvertableTableBinding("INTRAGRP_MODEL", "CHARGE_FLAG", typeof(InternationalAllocationOfChargesPropertyConverter))]
		[PropertyCategory(20)]
		public InternationalAllocationOfCharges DisbursementFlag
		{
			get { return mDisbursementFlag; }
			set { SetPropertyValue("DisbursementFlag", ref mDisbursementFlag, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "CHARGE_ACC")]
		[PropertyCategory(20)]
		public string DisbursementAccount
		{
			get { return mDisbursementAccount; }
			set { SetToUpperPropertyValue("DisbursementAccount", ref mDisbursementAccount, value); }
		}

		[PropertyCategory(20)]
		[TableBinding("INTRAGRP_MODEL", "R_CHARGE_ACC_ID")]
		public System.Nullable<int> DisbursementAccountID
		{
			get { return mDisbursementAccountId; }
			set { SetPropertyValue("DisbursementAccountID", ref mDisbursementAccountId, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "PAYMENT_MODE", typeof(InternationalMethodOfPaymentPropertyConverter))]
		[PropertyCategory(20)]
		public InternationalMethodOfPayment MethodOfPayment
		{
			get { return mMethodOfPayment; }
			set { SetPropertyValue("MethodOfPayment", ref mMethodOfPayment, value); }
		}

		[PropertyCategory(20)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "AIM", typeof(PurposeTypePropertyConverter))]
		public PurposeType Purpose
		{
			get { return m_purpose; }
			set { SetPropertyValue("Purpose", ref m_purpose, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "CUR_PURCHASE", typeof(BoolPropertyConverter))]
		[PropertyCategory(20)]
		public bool CurrencyBuyFlag
		{
			get { return mCurrencyBuyFlag; }
			set { SetPropertyValue("CurrencyBuyFlag", ref mCurrencyBuyFlag, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "CUR_PURCHASE_REF")]
		[PropertyCategory(20)]
		public string CurrencyBuyReference
		{
			get { return mCurrencyBuyReference; }
			set { SetPropertyValue("CurrencyBuyReference", ref mCurrencyBuyReference, value); }
		}

		[PropertyCategory(20)]
		[TableBinding("INTRAGRP_MODEL", "CUR_PURCHASE_DATE")]
		public DateTime? CurrencyBuyDate
		{
			get { return mCurrencyBuyDate; }
			set
			{
				// A null date is replaced with Database.DATETIME_DEF_VALUE_FOR_DBNULL before
				// storage, so once set, this property never holds null. A transfer copied in with
				// no purchase date therefore comes back out with that default value, not null.
				if (!value.HasValue)
				{
					value = Database.DATETIME_DEF_VALUE_FOR_DBNULL;
				}
				SetPropertyValue("CurrencyBuyDate", ref mCurrencyBuyDate, value);
			}
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "PAID_WARN", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool PayeeReminderFlag
		{
			get { return mPayeeReminderFlag; }
			set { SetPropertyValue("PayeeReminderFlag", ref mPayeeReminderFlag, value); }
		}

		[PropertyCategory(40)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "PAID_WARN_MODE", typeof(ReminderModePropertyConverter))]
		public ReminderMode PayeeReminderMode
		{
			get { return mPayeeReminderMode; }
			set { SetPropertyValue("PayeeReminderMode", ref mPayeeReminderMode, value); }
		}

		[PropertyCategory(40)]
		[TableBinding("INTRAGRP_MODEL", "PAID_WARN_CODE")]
		public string PayeeReminderNumber
		{
			get { return mPayeeReminderNumber; }
			set { SetPropertyValue("PayeeReminderNumber", ref mPayeeReminderNumber, value); }
		}


		[PropertyCategory(40)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "WARN_BANK_FLAG", typeof(BoolPropertyConverter))]
		public bool PayeeBankReminderFlag
		{
			get { return mPayeeBankReminderFlag; }
			set { SetPropertyValue("PayeeBankReminderFlag", ref mPayeeBankReminderFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "WARN_BANK_MODE", typeof(ReminderModePropertyConverter))]
		[PropertyCategory(40)]
		public ReminderMode PayeeBankReminderMode
		{
			get { return mPayeeBankReminderMode; }
			set { SetPropertyValue("PayeeBankReminderMode", ref mPayeeBankReminderMode, value); }
		}

		[PropertyCategory(40)]
		[TableBinding("INTRAGRP_MODEL", "WARN_BANK_CODE")]
		public string PayeeBankReminderNumber
		{
			get { return mPayeeBankReminderNumber; }
			set { SetPropertyValue("PayeeBankReminderNumber", ref mPayeeBankReminderNumber, value); }
		}

		[PropertyCategory(40)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "CONTRACT_PAY", typeof(BoolPropertyConverter))]
		public bool ContractSettlementFlag
		{
			get { return mContractSettlementFlag; }
			set { SetPropertyValue("ContractSettlementFlag", ref mContractSettlementFlag, value); }
		}

		[PropertyCategory(40)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "INTRA_GROUP_PAY", typeof(BoolPropertyConverter))]
		public bool IntercompanyFlag
		{
			get { return mIntercompanyFlag; }
			set { SetPropertyValue("IntercompanyFlag", ref mIntercompanyFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "IDENT_NEEDED_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool BeneficiaryIDRequiredFlag
		{
			get { return mBeneficiaryIdRequiredFlag; }
			set { SetPropertyValue("BeneficiaryIDRequiredFlag", ref mBeneficiaryIdRequiredFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "PAYMENT_EXC_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool ExclusiveSettlementFlag
		{
			get { return mExclusiveSettlementFlag; }
			set { SetPropertyValue("ExclusiveSettlementFlag", ref mExclusiveSettlementFlag, value); }
		}

		[PropertyCategory(40)]
		[ConvertableTableBinding("INTRAGRP_MODEL", "PRIORITY", typeof(BoolPropertyConverter))]
		public bool PriorityFlag
		{
			get { return mPriorityFlag; }
			set { SetPropertyValue("PriorityFlag", ref mPriorityFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "SETT_OFF_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool NettingFlag
		{
			get { return mNettingFlag; }
			set { SetPropertyValue("NettingFlag", ref mNettingFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "RTGS_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool RTGSFlag
		{
			get { return mRtgsFlag; }
			set { SetPropertyValue("RTGSFlag", ref mRtgsFlag, value); }
		}

		[ConvertableTableBinding("INTRAGRP_MODEL", "INSTRUCTION_FLAG", typeof(BoolPropertyConverter))]
		[PropertyCategory(40)]
		public bool BilateralInstructionFlag
		{
			get { return mBilateralInstructionFlag; }
			set { SetPropertyValue("BilateralInstructionFlag", ref mBilateralInstructionFlag, value); }
		}

		[PropertyCategory(40)]
		[TableBinding("INTRAGRP_MODEL", "INSTRUCTION_TEXT")]
		public string BilateralInstructionText
		{
			get { return mBilateralInstructionText; }
			set { SetPropertyValue("BilateralInstructionText", ref mBilateralInstructionText, value); }
		}

		/// <summary>
		/// Hides the inherited ZU_01 with new only to attach a column binding. The value still
		/// lives in the base class, so reading through either type gives the same result. ZU_02 to
		/// ZU_10 follow the same pattern.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "ZU_01")]
		public new string ZU_01
		{
			get { return base.ZU_01; }
			set { base.ZU_01 = value; }
		}

		[TableBinding("INTRAGRP_MODEL", "ZU_02")]
		public new string ZU_02
		{
			get { return base.ZU_02; }
			set { base.ZU_02 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_03")]
		public new string ZU_03
		{
			get { return base.ZU_03; }
			set { base.ZU_03 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_04")]
		public new string ZU_04
		{
			get { return base.ZU_04; }
			set { base.ZU_04 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_05")]
		public new string ZU_05
		{
			get { return base.ZU_05; }
			set { base.ZU_05 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_06")]
		public new string ZU_06
		{
			get { return base.ZU_06; }
			set { base.ZU_06 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_07")]
		public new string ZU_07
		{
			get { return base.ZU_07; }
			set { base.ZU_07 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_08")]
		public new string ZU_08
		{
			get { return base.ZU_08; }
			set { base.ZU_08 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_09")]
		public new string ZU_09
		{
			get { return base.ZU_09; }
			set { base.ZU_09 = value; }
		}
		[TableBinding("INTRAGRP_MODEL", "ZU_10")]
		public new string ZU_10
		{
			get { return base.ZU_10; }
			set { base.ZU_10 = value; }
		}


		#endregion

		/// <summary>
		/// Template identity. Neither copy method reads or writes TemplateCode or Description, so
		/// refreshing a template from a transfer keeps its code and description.
		/// </summary>
		[TableBinding("INTRAGRP_MODEL", "MODEL_CODE")]
		public string TemplateCode
		{
			get { return mTemplateCode; }
			set { SetToUpperPropertyValue("TemplateCode", ref mTemplateCode, value); }
		}

		[TableBinding("INTRAGRP_MODEL", "DESCRIPTION")]
		public string Description
		{
			get { return mDescription; }
			set { SetPropertyValue("Description", ref mDescription, value); }
		}
		#endregion

		#region Methods

		/// <summary>
		/// Overwrites this template with the transfer's values, one property at a time, through the
		/// setters. There is no null check, so a null transfer throws a NullReferenceException at
		/// the first line, unlike InitializeTransfer. A property added to both classes must be
		/// copied here and in InitializeTransfer, or it will not round-trip.
		/// </summary>
		public void InitializeTemplate(InternationalTreasuryTransfer transfer)
		{
			CurrencyCode = transfer.CurrencyCode;
			TransactionCode = transfer.TransactionCode;
			CompanyCode = transfer.CompanyCode;
			// ApplicantCode is protected, so this line and its counterpart in InitializeTransfer
			// are how it is filled from a transfer.
			ApplicantCode = transfer.ApplicantCode;
			IssuingBranch = transfer.IssuingBranch;

			DebitAccount = transfer.DebitAccount;

			CorrespondentBICCode = transfer.CorrespondentBICCode;

			Rate = transfer.Rate;
			// Replaces the construction-time default value date with the transfer's date.
			ValueDate = transfer.ValueDate;

			// Reasons has no setter, so each line is copied into this template's own StringLines4
			// instead of sharing the transfer's object.
			Reasons.Line1 = transfer.Reasons.Line1;
			Reasons.Line2 = transfer.Reasons.Line2;
			Reasons.Line3 = transfer.Reasons.Line3;
			Reasons.Line4 = transfer.Reasons.Line4;

			BudgetCode = transfer.BudgetCode;
			
			// The charge account code is copied here, and its id is copied further down with the
			// other ids. Both come from the same transfer, so they stay paired.
			DisbursementFlag = transfer.DisbursementFlag;
			DisbursementAccount = transfer.DisbursementAccount;

			MethodOfPayment = transfer.MethodOfPayment;

			CurrencyBuyFlag = transfer.CurrencyBuyFlag;
			CurrencyBuyReference = transfer.CurrencyBuyReference;
			// A null purchase date on the transfer is stored here as the database default date by
			// this template's setter.
			CurrencyBuyDate = transfer.CurrencyBuyDate;

			PayeeReminderFlag = transfer.PayeeReminderFlag;
			PayeeReminderMode = transfer.PayeeReminderMode;
			PayeeReminderNumber = transfer.PayeeReminderNumber;

			PayeeBankReminderFlag = transfer.PayeeBankReminderFlag;
			PayeeBankReminderMode = transfer.PayeeBankReminderMode;
			PayeeBankReminderNumber = transfer.PayeeBankReminderNumber;

			ContractSettlementFlag = transfer.ContractSettlementFlag;
			IntercompanyFlag = transfer.IntercompanyFlag;
			NettingFlag = transfer.NettingFlag;
			PriorityFlag = transfer.PriorityFlag;
			RTGSFlag = transfer.RTGSFlag;
			BilateralInstructionFlag = transfer.BilateralInstructionFlag;
			BilateralInstructionText = transfer.BilateralInstructionText;
			BeneficiaryIDRequiredFlag = transfer.BeneficiaryIDRequiredFlag;
			ExclusiveSettlementFlag = transfer.ExclusiveSettlementFlag;
			EconomicCode = transfer.EconomicCode;
			CountryCode = transfer.CountryCode;
			
			// Copied line by line for the same reason as Reasons.
			FreeText.Line1 = transfer.FreeText.Line1;
			FreeText.Line2 = transfer.FreeText.Line2;

			CorrespondentOccasionalFlag = transfer.CorrespondentOccasionalFlag;
			CorrespondentBranchCode = transfer.CorrespondentBranchCode;
			LinkNumber = transfer.LinkNumber;
			CmpPayeeAccount = transfer.CmpPayeeAccount;
			CmpBeneficiaryCode = transfer.CmpBeneficiaryCode;

			CmpPayeeCode = transfer.CmpPayeeCode;
            CmpPayeeAccountID = transfer.CmpPayeeAccountID;

		    DisbursementAccountID = transfer.DisbursementAccountID;

		    DebitAccountID = transfer.DebitAccountID;

		    // Assigns through the hiding properties, which write to the base class storage.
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

		    Purpose = transfer.Purpose;
		}

		/// <summary>
		/// Reverse of InitializeTemplate. It writes every value the template carries onto the
		/// transfer through the transfer's setters and leaves the transfer's other members as they
		/// were. A null transfer is ignored silently.
		/// </summary>
		public void InitializeTransfer(InternationalTreasuryTransfer transfer)
		{
			if (null == transfer) return;

			transfer.CurrencyCode = CurrencyCode;
			transfer.TransactionCode = TransactionCode;
			transfer.CompanyCode = CompanyCode;
			transfer.ApplicantCode = ApplicantCode;
			transfer.IssuingBranch = IssuingBranch;

			transfer.DebitAccount = DebitAccount;

			transfer.CorrespondentBICCode = CorrespondentBICCode;

			transfer.Rate = Rate;
			transfer.ValueDate = ValueDate;

			// The transfer's Reasons is read and its lines are set one by one, mirroring how the
			// template copied them in.
			transfer.Reasons.Line1 = Reasons.Line1;
			transfer.Reasons.Line2 = Reasons.Line2;
			transfer.Reasons.Line3 = Reasons.Line3;
			transfer.Reasons.Line4 = Reasons.Line4;

			transfer.BudgetCode = BudgetCode;

			transfer.DisbursementFlag = DisbursementFlag;
			transfer.DisbursementAccount = DisbursementAccount;

			transfer.MethodOfPayment = MethodOfPayment;

			transfer.CurrencyBuyFlag = CurrencyBuyFlag;
			transfer.CurrencyBuyReference = CurrencyBuyReference;
			// Once the template's date has been set, this is never null. A null given earlier
			// reaches the transfer as the database default date.
			transfer.CurrencyBuyDate = CurrencyBuyDate;

			transfer.PayeeReminderFlag = PayeeReminderFlag;
			transfer.PayeeReminderMode = PayeeReminderMode;
			transfer.PayeeReminderNumber = PayeeReminderNumber;

			transfer.PayeeBankReminderFlag = PayeeBankReminderFlag;
			transfer.PayeeBankReminderMode = PayeeBankReminderMode;
			transfer.PayeeBankReminderNumber = PayeeBankReminderNumber;

			transfer.ContractSettlementFlag = ContractSettlementFlag;
			transfer.IntercompanyFlag = IntercompanyFlag;
			transfer.NettingFlag = NettingFlag;
			transfer.PriorityFlag = PriorityFlag;
			transfer.RTGSFlag = RTGSFlag;
			transfer.BilateralInstructionFlag = BilateralInstructionFlag;
			transfer.BilateralInstructionText = BilateralInstructionText;
			transfer.BeneficiaryIDRequiredFlag = BeneficiaryIDRequiredFlag;
			transfer.ExclusiveSettlementFlag = ExclusiveSettlementFlag;
			transfer.EconomicCode = EconomicCode;
			transfer.CountryCode = CountryCode;

			transfer.FreeText.Line1 = FreeText.Line1;
			transfer.FreeText.Line2 = FreeText.Line2;

			transfer.CorrespondentOccasionalFlag = CorrespondentOccasionalFlag;
			transfer.CorrespondentBranchCode = CorrespondentBranchCode;
			transfer.LinkNumber = LinkNumber;
			transfer.CmpPayeeAccount = CmpPayeeAccount;
			transfer.CmpBeneficiaryCode = CmpBeneficiaryCode;

			transfer.CmpPayeeCode = CmpPayeeCode;
            transfer.CmpPayeeAccountID = CmpPayeeAccountID;

		    transfer.DisbursementAccountID = DisbursementAccountID;
            transfer.DebitAccountID = DebitAccountID;

			// Reads the hiding properties, which return the base class values.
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

		    transfer.Purpose = Purpose;
		}

		#endregion
	}
}
