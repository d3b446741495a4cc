using System;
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
using Raldevio.Universe.Core.Udf.Services;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
  /// <summary>
  /// Intragroup transfer
  /// </summary>
  [UdfTableBinding("INTRAGRP_TRANSFER")]
  public class InternationalTreasuryTransfer : PaymentInternalBaseEntity<IInternationalTreasuryTransfer>, IInternationalTreasuryTransfer
  {
    /// <summary>
    /// Creates the instance of the class
    /// </summary>
    public InternationalTreasuryTransfer()
    {
    }

    /// <summary>
    /// The explicit interface member returns the base warnings unchanged.
    /// </summary>
    string IEntityValidation.Warnings
    {
      get { return base.Warnings; }
    }
    protected string m_cmpBeneficiaryCode;

    private bool m_amountInTransactionCurrencyFlag;
    private InternationalAllocationOfCharges m_disbursementFlag;
    protected string m_disbursementAccount;
    private Nullable<int> m_disbursementAccountID;
    private InternationalMethodOfPayment m_methodOfPayment;
    private bool m_currencyBuyFlag;
    private string m_currencyBuyReference;
    private Nullable<DateTime> m_currencyBuyDate;
    protected PurposeType m_purpose;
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
    private Nullable<int> m_ApplicantSuffix;
    private Nullable<int> m_CompanySuffix;
    private bool m_confirmFlag;
    private bool m_remittanceFlag;
    private int m_internationalTreasuryTransferID;

    //Checks the transfer's validity
    protected InternationalTreasuryValidator m_Validator;
    //The import validation specification
    protected InternationalTreasuryImportValidationSpecification m_Specification;

    #region Properties
    /// <summary>
    /// Gets or sets the applicant's code
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "BENEFICIARY_CMP")]
    protected string ApplicantCodeIntTre
    {
      // This exposes the base applicant code under the INTRAGRP_TRANSFER column BENEFICIARY_CMP.
      // It is protected because it exists only for the column binding.
      get { return m_applicantCode; }
      set
      {
        SetToUpperPropertyValue("ApplicantCodeIntTre", ref m_applicantCode, value);
      }
    }

    /// <summary>
    /// Gets or sets the account's branch code
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "BRANCH_CODE")]
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    [PropertyValidation(true, 1)]
    public string IssuingBranch
    {
      get { return m_issuingBranch; }
      set
      {
        if (string.IsNullOrEmpty(value))
        {
          // A null or empty branch falls back to the debit account's branch code, so the stored
          // branch is blank only when that code is blank too. The fallback is read at assignment
          // time, so setting the debit account later does not refill this value.
          value = DebitAccountBranchCode;
        }
        // The value is stored upper-cased. IsProfileParamsChanged compares it ordinally, so the
        // case stays consistent with what GetProfileParams recorded.
        SetToUpperPropertyValue("IssuingBranch", ref m_issuingBranch, value);
      }
    }

    /// <summary>
    /// Gets or sets the beneficiary cash company code
    /// </summary>
    [TableBinding("PAYMENT", "BEN_CASH_CMP")]
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    public string CmpBeneficiaryCode
    {
      get { return m_cmpBeneficiaryCode; }
      set { SetToUpperPropertyValue("CmpBeneficiaryCode", ref m_cmpBeneficiaryCode, value); }
    }

    /// <summary>
    /// This shares m_cmpBeneficiaryCode with CmpBeneficiaryCode. The same code is written to both
    /// the PAYMENT and the INTRAGRP_TRANSFER columns, and setting either property changes both.
    /// Each raises its own change name.
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "BEN_CASH_CMP")]
    public string CmpBeneficiaryCodeIntTre
    {
      get { return m_cmpBeneficiaryCode; }
      set { SetToUpperPropertyValue("CmpBeneficiaryCodeIntTre", ref m_cmpBeneficiaryCode, value); }
    }

    /// <summary>
    /// Starts as an empty string, so the getter returns empty, not null, until a value is set.
    /// </summary>
    private string m_correspondentBranchCode = string.Empty;
    /// <summary>
    /// Gets or sets the correspondent's branch code
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "OCC_BRANCH")]
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    public string CorrespondentBranchCode
    {
      get { return m_correspondentBranchCode; }
      set
      {
        SetToUpperPropertyValue("CorrespondentBranchCode", ref m_correspondentBranchCode, value);
      }
    }

    /// <summary>
    /// Starts as an empty string, so the getter returns empty, not null, until a value is set.
    /// </summary>
    string m_correspondentBICCode = string.Empty;
    /// <summary>
    /// Gets or sets the correspondent's BIC code
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "CORRESPONDENT")]
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    public string CorrespondentBICCode
    {
      get { return m_correspondentBICCode; }
      set
      {
        SetToUpperPropertyValue("CorrespondentBICCode", ref m_correspondentBICCode, value);
      }
    }

    /// <summary>
    /// Gets or sets the rate value
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "RATE")]
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    public override decimal Rate
    {
      get
      {
        return m_rate;
      }
      set
      {
        // SetRateValue does the storing. It is used instead of SetPropertyValue so that any
        // handling the base applies to a rate change still runs for this table's RATE column.
        SetRateValue(value);
      }
    }

    /// <summary>
    /// Gets or sets the value that indicates the amount is in transaction currency
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "AMOUNT_FLAG",
      typeof(BoolPropertyConverter))]
    public bool AmountInTransactionCurrencyFlag
    {
      get { return m_amountInTransactionCurrencyFlag; }
      set { SetPropertyValue("AmountInTransactionCurrencyFlag", ref m_amountInTransactionCurrencyFlag, value); }
    }

    /// <summary>
    /// Gets or sets the value date
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "SELL_BY_DATE")]
    public DateTime ValueDateIntTre
    {
      get
      {
        return m_valueDate;
      }
      set
      {
        // This shares m_valueDate with the base value date, so the one date is also bound to
        // SELL_BY_DATE in this table.
        SetPropertyValue("ValueDateIntTre", ref m_valueDate, value);
      }
    }

    /// <summary>
    /// Gets or sets the disbursement flag field value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "CHARGE_FLAG",
      typeof(InternationalAllocationOfChargesPropertyConverter))]
    public InternationalAllocationOfCharges DisbursementFlag
    {
      get { return m_disbursementFlag; }
      set { SetPropertyValue("DisbursementFlag", ref m_disbursementFlag, value); }
    }

    /// <summary>
    /// Gets or sets the charges debit account
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [TableBinding("PAYMENT", "CHARGE_ACC")]
    public string DisbursementAccount
    {
      get { return m_disbursementAccount; }
      set { SetToUpperPropertyValue("DisbursementAccount", ref m_disbursementAccount, value); }
    }

    /// <summary>
    /// This shares m_disbursementAccount with DisbursementAccount, so the charges account is bound
    /// to both the PAYMENT and the INTRAGRP_TRANSFER CHARGE_ACC columns. This binding stores the
    /// value as given, without upper-casing.
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "CHARGE_ACC")]
    protected string DisbursementAccountIntTre
    {
      get { return m_disbursementAccount; }
      set { SetPropertyValue("DisbursementAccountIntTre", ref m_disbursementAccount, value); }
    }

    /// <summary>
    /// Gets or sets the DisbursementAccountID value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [TableBinding("INTRAGRP_TRANSFER", "R_CHARGE_ACC_ID")]
    public Nullable<int> DisbursementAccountID
    {
      get
      {
        return m_disbursementAccountID;
      }
      set
      {
        SetPropertyValue("DisbursementAccountID", ref m_disbursementAccountID, value);
      }
    }


    /// <summary>
    /// Gets or sets the value that defines the payment mode
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "PAYMENT_MODE",
      typeof(InternationalMethodOfPaymentPropertyConverter))]
    public InternationalMethodOfPayment MethodOfPayment
    {
      get { return m_methodOfPayment; }
      set { SetPropertyValue("MethodOfPayment", ref m_methodOfPayment, value); }
    }

    /// <summary>
    /// Gets or sets the buy currency flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "CUR_PURCHASE_FLAG",
      typeof(BoolPropertyConverter))]
    public bool CurrencyBuyFlag
    {
      get { return m_currencyBuyFlag; }
      set { SetPropertyValue("CurrencyBuyFlag", ref m_currencyBuyFlag, value); }
    }

    /// <summary>
    /// Gets or sets the buy currency reference 
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "CUR_PURCHASE_REF")]
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    public string CurrencyBuyReference
    {
      get { return m_currencyBuyReference; }
      set { SetPropertyValue("CurrencyBuyReference", ref m_currencyBuyReference, value); }
    }

    /// <summary>
    /// Gets or sets the currency buy date
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [TableBinding("INTRAGRP_TRANSFER", "CUR_PURCHASE_DATE")]
    public Nullable<DateTime> CurrencyBuyDate
    {
      get { return m_currencyBuyDate; }
      set
      {
        // A null date is replaced by the database's default value for DBNULL before it is stored.
        // After any assignment this property therefore holds a value, and callers testing HasValue
        // will see true.
        if (!value.HasValue)
          value = Database.DATETIME_DEF_VALUE_FOR_DBNULL;
        SetPropertyValue("CurrencyBuyDate", ref m_currencyBuyDate, value);
      }
    }

    /// <summary>
    /// Gets or sets the purpose
    /// </summary>
    [PropertyCategory((int)PropertyCategories.CurrencyOperationData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "AIM",
      typeof(PurposeTypePropertyConverter))]
    public PurposeType Purpose
    {
      get { return m_purpose; }
      set { SetPropertyValue("Purpose", ref m_purpose, value); }
    }

    /// <summary>
    /// Gets or sets the value that indicates the payee should be notified
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "PAID_WARN",
      typeof(BoolPropertyConverter))]
    public bool PayeeReminderFlag
    {
      get { return m_payeeReminderFlag; }
      set { SetPropertyValue("PayeeReminderFlag", ref m_payeeReminderFlag, value); }
    }

    /// <summary>
    /// Gets or sets the method to notify the payee should be notified
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "PAID_WARN_MODE",
      typeof(ReminderModePropertyConverter))]
    public ReminderMode PayeeReminderMode
    {
      get { return m_payeeReminderMode; }
      set { SetPropertyValue("PayeeReminderMode", ref m_payeeReminderMode, value); }
    }

    /// <summary>
    /// Gets or sets the payment reminder number
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [TableBinding("INTRAGRP_TRANSFER", "PAID_WARN_CODE")]
    public string PayeeReminderNumber
    {
      get { return m_payeeReminderNumber; }
      set { SetPropertyValue("PayeeReminderNumber", ref m_payeeReminderNumber, value); }
    }

    /// <summary>
    /// Gets or sets the value that indicates the payee's bank should be notified
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "WARN_BANK_FLAG",
      typeof(BoolPropertyConverter))]
    public bool PayeeBankReminderFlag
    {
      get { return m_payeeBankReminderFlag; }
      set { SetPropertyValue("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value); }
    }

    /// <summary>
    /// Gets or sets the payee bank reminder mode
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "WARN_BANK_MODE",
      typeof(ReminderModePropertyConverter))]
    public ReminderMode PayeeBankReminderMode
    {
      get { return m_payeeBankReminderMode; }
      set { SetPropertyValue("PayeeBankReminderMode", ref m_payeeBankReminderMode, value); }
    }

    /// <summary>
    /// Gets or sets the payee bank reminder number
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "WARN_BANK_CODE")]
    [PropertyCategory((int)PropertyCategories.Notification)]
    public string PayeeBankReminderNumber
    {
      get { return m_payeeBankReminderNumber; }
      set { SetPropertyValue("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value); }
    }

    /// <summary>
    /// Gets or sets the conract settlement flag
    /// </summary>
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "CONTRACT_PAY",
      typeof(BoolPropertyConverter))]
    [PropertyCategory((int)PropertyCategories.Notification)]
    public bool ContractSettlementFlag
    {
      get { return m_contractSettlementFlag; }
      set { SetPropertyValue("ContractSettlementFlag", ref m_contractSettlementFlag, value); }
    }

    /// <summary>
    /// Gets or sets the intercompany flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "INTRA_GROUP_PAY",
      typeof(BoolPropertyConverter))]
    public bool IntercompanyFlag
    {
      get { return m_intercompanyFlag; }
      set { SetPropertyValue("IntercompanyFlag", ref m_intercompanyFlag, value); }
    }

    /// <summary>
    /// Gets or sets the beneficiary ID required flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "IDENT_FLAG",
      typeof(BoolPropertyConverter))]
    public bool BeneficiaryIDRequiredFlag
    {
      get { return m_beneficiaryIDRequiredFlag; }
      set { SetPropertyValue("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value); }
    }

    /// <summary>
    /// Gets or sets the exclusive settlement flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "PAYM_EXC_FLAG",
      typeof(BoolPropertyConverter))]
    public bool ExclusiveSettlementFlag
    {
      get { return m_exclusiveSettlementFlag; }
      set { SetPropertyValue("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value); }
    }

    /// <summary>
    /// Gets or sets the priority flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "PRIORITY",
      typeof(BoolPropertyConverter))]
    public bool PriorityFlag
    {
      get { return m_priorityFlag; }
      set { SetPropertyValue("PriorityFlag", ref m_priorityFlag, value); }
    }

    /// <summary>
    /// Gets or sets the netting flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "SET_OFF_FLAG",
      typeof(BoolPropertyConverter))]
    public bool NettingFlag
    {
      get { return m_nettingFlag; }
      set { SetPropertyValue("NettingFlag", ref m_nettingFlag, value); }
    }

    /// <summary>
    /// Gets or sets the RTGS flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "RTGS_FLAG",
      typeof(BoolPropertyConverter))]
    public bool RTGSFlag
    {
      get { return m_rtgsFlag; }
      set { SetPropertyValue("RTGSFlag", ref m_rtgsFlag, value); }
    }

    /// <summary>
    /// Gets or sets the bilateral instruction flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "INSTRUCTION_FLAG",
      typeof(BoolPropertyConverter))]
    public bool BilateralInstructionFlag
    {
      get { return m_bilateralInstructionFlag; }
      set { SetPropertyValue("BilateralInstructionFlag", ref m_bilateralInstructionFlag, value); }
    }

    /// <summary>
    /// Gets or sets the bilateral instruction text
    /// </summary>
    [PropertyCategory((int)PropertyCategories.Notification)]
    [TableBinding("INTRAGRP_TRANSFER", "INSTRUCTION_TEXT")]
    public string BilateralInstructionText
    {
      get { return m_bilateralInstructionText; }
      set { SetPropertyValue("BilateralInstructionText", ref m_bilateralInstructionText, value); }
    }

    /// <summary>
    /// Gets or sets the applicant's suffix
    /// </summary>
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    [TableBinding("INTRAGRP_TRANSFER", "BENEFICIARY_SUFF")]
    public Nullable<int> ApplicantSuffix
    {
      get { return m_ApplicantSuffix; }
      set { SetPropertyValue("ApplicantSuffix", ref m_ApplicantSuffix, value); }
    }

    /// <summary>
    /// Gets or sets the company suffix
    /// </summary>
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    [TableBinding("INTRAGRP_TRANSFER", "CMP_SUFF")]
    public Nullable<int> CompanySuffix
    {
      get { return m_CompanySuffix; }
      set { SetPropertyValue("CompanySuffix", ref m_CompanySuffix, value); }
    }

    /// <summary>
    /// Gets or sets the ticket flag value
    /// </summary>
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "TICKET_FLAG",
      typeof(BoolPropertyConverter))]
    protected bool TicketFlagInt
    {
      get { return m_ticketFlag; }
      // The change is raised under the name "TicketFlag" rather than this property's name, so
      // listeners keyed on the base ticket flag are notified.
      set { SetPropertyValue("TicketFlag", ref m_ticketFlag, value); }
    }

    /// <summary>
    /// Gets or sets the confirm flag flag 
    /// </summary>
    [PropertyCategory((int)PropertyCategories.SpecialInstructions)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "CONFIRM_FLAG",
        typeof(BoolPropertyConverter))]
    public bool ConfirmFlag
    {
      get { return m_confirmFlag; }
      set { SetPropertyValue("ConfirmFlag", ref m_confirmFlag, value); }
    }

    /// <summary>
    /// Gets or sets the value of remmitance flag
    /// </summary>
    [PropertyCategory((int)PropertyCategories.SpecialInstructions)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "DEPOSIT_FLAG",
        typeof(BoolPropertyConverter))]
    public bool RemittanceFlag
    {
      get { return m_remittanceFlag; }
      set { SetPropertyValue("RemittanceFlag", ref m_remittanceFlag, value); }
    }

    /// <summary>
    /// Gets or sets the InternationalTreasuryTransferID
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "INTRAGRP_TRANSFER_ID")]
    protected int InternationalTreasuryTransferID
    {
      // This ties the row key of INTRAGRP_TRANSFER to the entity. It is protected so callers
      // cannot set it through the public surface.
      get { return m_internationalTreasuryTransferID; }
      set
      {
        SetPropertyValue("InternationalTreasuryTransferID", ref m_internationalTreasuryTransferID, value);
      }
    }

    /// <summary>
    /// Gets or sets the site number
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "SITE_NUMBER")]
    protected short SiteNumberIntTre
    {
      // This binds the base site number to this table's SITE_NUMBER column.
      get { return m_siteNumber; }
      set
      {
        SetPropertyValue("SiteNumberIntTre", ref m_siteNumber, value);
      }
    }

    /// <summary>
    /// Gets or sets the payment code
    /// </summary>
    [TableBinding("INTRAGRP_TRANSFER", "PAYMENT_CODE")]
    protected string TransactionNumberIntTre
    {
      // This binds the base transaction number to PAYMENT_CODE, so both tables carry the same
      // payment code.
      get { return m_transactionNumber; }
      set
      {
        SetPropertyValue("TransactionNumberIntTre", ref m_transactionNumber, value);
      }
    }

    private bool m_correspondentOccasionalFlag;

    /// <summary>
    /// Occasional correspondent
    /// </summary>
    [PropertyCategory((int)PropertyCategories.BasicGeneralData)]
    [ConvertableTableBinding("INTRAGRP_TRANSFER", "OCC_FLAG", typeof(BoolPropertyConverter))]
    public bool CorrespondentOccasionalFlag
    {
      get { return m_correspondentOccasionalFlag; }
      set { SetPropertyValue("CorrespondentOccasionalFlag", ref m_correspondentOccasionalFlag, value); }
    }

    /// <summary>
    /// Gets or sets the ZU_01 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_01")]
    public new string ZU_01
    {
      // This re-declares the base user field with new, binding it to the INTRAGRP_TRANSFER column.
      // Storage stays in the base, so reads and writes through either declaration see the same
      // value. ZU_02 to ZU_10 follow the same pattern.
      get { return base.ZU_01; }
      set { base.ZU_01 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_02 field value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_02")]
    public new string ZU_02
    {
      get { return base.ZU_02; }
      set { base.ZU_02 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_03 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_03")]
    public new string ZU_03
    {
      get { return base.ZU_03; }
      set { base.ZU_03 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_04 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_04")]
    public new string ZU_04
    {
      get { return base.ZU_04; }
      set { base.ZU_04 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_05 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_05")]
    public new string ZU_05
    {
      get { return base.ZU_05; }
      set { base.ZU_05 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_06 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_06")]
    public new string ZU_06
    {
      get { return base.ZU_06; }
      set { base.ZU_06 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_07 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_07")]
    public new string ZU_07
    {
      get { return base.ZU_07; }
      set { base.ZU_07 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_08 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_08")]
    public new string ZU_08
    {
      get { return base.ZU_08; }
      set { base.ZU_08 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_09 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_09")]
    public new string ZU_09
    {
      get { return base.ZU_09; }
      set { base.ZU_09 = value; }
    }

    /// <summary>
    /// Gets or sets the ZU_10 value
    /// </summary>
    [PropertyCategory((int)PropertyCategories.OtherInformation)]
    [TableBinding("INTRAGRP_TRANSFER", "ZU_10")]
    public new string ZU_10
    {
      get { return base.ZU_10; }
      set { base.ZU_10 = value; }
    }

    /// <summary>
    /// Gets the validator for this value 
    /// </summary>
    public override IBaseValidator Validator
    {
      get
      {
        // The validator is created on first access and reused afterwards. Dispose clears it, so a
        // later access builds a fresh one.
        if (m_Validator == null)
        {
          m_Validator = new InternationalTreasuryValidator();
        }
        return m_Validator;
      }
    }

    /// <summary>
    /// Gets the specification 
    /// </summary>
    protected override Specification<IInternationalTreasuryTransfer> Specification
    {
      get
      {
        // The import specification is created on first access and reused afterwards.
        if (m_Specification == null)
        {
          m_Specification = new InternationalTreasuryImportValidationSpecification();
        }
        return m_Specification;
      }
    }
    #endregion Properties

    /// <summary>
    /// Disposes all when closing
    /// </summary>
    public override void Dispose()
    {
      // Only the validator is disposed. The specification is just released.
      if (m_Validator != null)
      {
        m_Validator.Dispose();
        // Nulling the field lets the Validator getter recreate the validator instead of returning
        // a disposed one.
        m_Validator = null;
      }
      m_Specification = null;
      // The base is disposed last, after this class has released its own objects.
      base.Dispose();
    }

    /// <summary>
    /// Findes the values that determine is the value profile should be returned or not
    /// </summary>
    protected override bool IsProfileParamsChanged()
    {
      // No recorded parameters means no profile has been picked yet, so nothing counts as changed.
      if (m_profileFilterParams == null)
      {
        return false;
      }

      // The base parameters are checked first. Any change there is enough on its own.
      if (base.IsProfileParamsChanged())
      {
        return true;
      }

      // The comparison is ordinal and case-sensitive. It works because both setters upper-case
      // their values. A null on either side differs from any non-null value, and two nulls compare
      // equal. Any field added in GetProfileParams needs a matching check here, or profile
      // reselection will miss changes to it.
      return string.CompareOrdinal(m_profileFilterParams.BranchCode, IssuingBranch) != 0
          || string.CompareOrdinal(m_profileFilterParams.CmpBeneficiaryCode, CmpBeneficiaryCode) != 0;
    }

    /// <summary>
    /// Gets the profile params
    /// </summary>
    protected override CompanyProfileParams GetProfileParams()
    {
      // The base fills the common parameters. This transfer adds the issuing branch and the
      // beneficiary cash company, which are the same two values IsProfileParamsChanged compares.
      CompanyProfileParams _params = base.GetProfileParams();
      _params.BranchCode = IssuingBranch;
      _params.CmpBeneficiaryCode = CmpBeneficiaryCode;

      return _params;
    }
  }
}
