/*
 * Defines five classes of string constants whose values are upper-case, underscore-separated
 * names, lined up by member name with the attribute classes in InternationalTransferAttributes.cs.
 * Reading both through one member name, such as ApplicantCode, links the key ApplicantCodeInt to
 * BENEFICIARY_CMP. Many values repeat across classes, including BENEFICIARY_CMP, SITE_NUMBER and
 * PAYMENT_CODE. Some members have no attribute counterpart, such as Rate. Because these are C#
 * constants, their values are compiled into every caller, so changing one means rebuilding the
 * code that reads it.
 */
using System;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class InternationalTransferFields
    {
        /// <summary>
        /// BENEFICIARY_CMP is the ApplicantCode value in all four transfer field classes here,
        /// though each attribute class uses a different suffixed key.
        /// </summary>
        public const string ApplicantCode = "BENEFICIARY_CMP"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "BRANCH_CODE";	//CODE_BRANCH
        public const string ApplicantSuffix = "BENEFICIARY_SUFF"; 
        public const string CompanySuffix = "CMP_SUFF";
        public const string THPBeneficiaryCode = "BENEFICIARY_CLIENT"; //CODE_BENEFICIARY_THIRD_PARTY
        public const string THPPayeeCode = "CLIENT_CODE";
        public const string CorrespondentBranchCode = "OCC_BRANCH";		//CODE_OCCASIONAL_BRANCH
        public const string CorrespondentBICCode = "CORRESPONDENT";		//CORRESPONDENT
        /// <summary>
        /// InternationalTransferAttributes has no member named Rate. The commercial and both
        /// treasury field classes also declare RATE.
        /// </summary>
        public const string Rate = "RATE";		//RATE
        public const string AmountInTransactionCurrencyFlag = "AMOUNT_FLAG"; //AMOUNT_TRANSACTION_CURRENCY
        public const string ValueDate = "SELL_BY_DATE";		//DATE_VALUE_BUY_SELL
        /// <summary>
        /// DisbursementFlag, DisbursementAccount and DisbursementAccountID map to CHARGE_FLAG,
        /// CHARGE_ACC and R_CHARGE_ACC_ID. The commercial and international treasury field classes
        /// use the same three strings.
        /// </summary>
        public const string DisbursementFlag = "CHARGE_FLAG";	//DISBURSEMENT
        public const string DisbursementAccount = "CHARGE_ACC";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "R_CHARGE_ACC_ID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "PAYMENT_MODE";	//METHOD_OF_PAYMENT
        public const string CurrencyBuyFlag = "CUR_PURCHASE_FLAG";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CUR_PURCHASE_REF";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CUR_PURCHASE_DATE";	//DATE_BUY_CURRENCY
        public const string Purpose2 = "PURPOSE2";			//EXTRACT_TRANSFER MATCHING PURPOSE  CART, SWIFT 
        /// <summary>
        /// PayeeReminderFlag is PAID_WARN here and in InternationalTreasuryTransferFields, but
        /// PAID_WARN_FLAG in DomesticTreasuryTransferFields. Code that maps this member must read
        /// it from the class of the matching transfer type.
        /// </summary>
        public const string PayeeReminderFlag = "PAID_WARN";
        public const string PayeeReminderMode = "PAID_WARN_MODE";
        public const string PayeeReminderNumber = "PAID_WARN_CODE";
        public const string PayeeBankReminderFlag = "WARN_BANK_FLAG"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "WARN_BANK_MODE";
        public const string PayeeBankReminderNumber = "WARN_BANK_CODE";
        public const string ContractSettlementFlag = "CONTRACT_PAY";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "INTRA_GROUP_PAY";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "IDENT_FLAG"; //BENEFICIARY_ID_REQUIRED
        /// <summary>
        /// ExclusiveSettlementFlag is PAYM_EXC_FLAG here and in
        /// InternationalTreasuryTransferFields, but PAY_EXC_FLAG in DomesticTreasuryTransferFields.
        /// </summary>
        public const string ExclusiveSettlementFlag = "PAYM_EXC_FLAG";	//PAYMENT_EXCLUSIVE SETTLEMENT
        public const string PriorityFlag = "PRIORITY";
        public const string NettingFlag = "SET_OFF_FLAG";	//OFFSETTING
        public const string RTGSFlag = "RTGS_FLAG";
        public const string BilateralInstructionFlag = "INSTRUCTION_FLAG"; // BILATERAL_INSTRUCTION
        public const string BilateralInstructionText = "INSTRUCTION_TEXT";
        /// <summary>
        /// TICKET_FLAG, CONFIRM_FLAG and DEPOSIT_FLAG are identical in all four transfer field
        /// classes, with RemittanceFlag mapped to DEPOSIT_FLAG.
        /// </summary>
        public const string TicketFlag = "TICKET_FLAG";
        public const string ConfirmFlag = "CONFIRM_FLAG";
        public const string RemittanceFlag = "DEPOSIT_FLAG";
        /// <summary>
        /// Each transfer type has its own ID column: INTERNAT_TRANSFER_ID here, and
        /// COMMERC_TRANSFER_ID, CASH_TRANSFER_ID and INTRAGRP_TRANSFER_ID in the other classes.
        /// </summary>
        public const string InternationalTransferID = "INTERNAT_TRANSFER_ID";
        /// <summary>
        /// SITE_NUMBER and PAYMENT_CODE recur as SiteNumber and TransactionNumber in every field
        /// class here, CommercialInvoiceFields included.
        /// </summary>
        public const string SiteNumber = "SITE_NUMBER";
        public const string TransactionNumber = "PAYMENT_CODE";
        /// <summary>
        /// OCC_FLAG and BEN_THP_EXTRA_FLAG back the two occasional flags. CommercialTransferFields
        /// also declares BEN_THP_EXTRA_FLAG, though CommercialTransferAttributes has no such
        /// member.
        /// </summary>
        public const string CorrespondentOccasionalFlag = "OCC_FLAG";
        public const string BeneficiaryTHPOccasionalFlag = "BEN_THP_EXTRA_FLAG";
        /// <summary>
        /// AIM is the Purpose column here and in both treasury field classes.
        /// </summary>
        public const string Purpose = "AIM"; //OBJECTIVE
        public const string Direct = "DIRECT_FLAG";
        public const string BenefRef = "BENEF_REFER";

        //Carte INSPIRE
        public const string GoodsPurchase = "FINOPER_FLAG";//GOODS_PURCHASE

        //SWIFT
        public const string NIF = "NIF";
        public const string NOF = "NOF";
        /// <summary>
        /// ISIN_CODE is the column for the attribute key ISINCode, while NIF and NOF keep the same
        /// text in both classes.
        /// </summary>
        public const string ISINCode = "ISIN_CODE";


        /// <summary>
        /// INVOICE1 to INVOICE6 have no counterpart in InternationalTransferAttributes.
        /// DomesticTreasuryTransferFields declares the same six strings plus INVOICE7.
        /// </summary>
        public const string Invoice1 = "INVOICE1";
        public const string Invoice2 = "INVOICE2";
        public const string Invoice3 = "INVOICE3";
        public const string Invoice4 = "INVOICE4";
        public const string Invoice5 = "INVOICE5";
        public const string Invoice6 = "INVOICE6";
        

    }

    /// <summary>
    /// Columns for commercial transfers. It shares the ApplicantCode, IssuingBranch, THP code,
    /// rate, value date, disbursement and currency-purchase strings with
    /// InternationalTransferFields and adds the commercial and financing columns.
    /// </summary>
    public class CommercialTransferFields
    {
        public const string ApplicantCode = "BENEFICIARY_CMP"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "BRANCH_CODE";
        public const string THPBeneficiaryCode = "BENEFICIARY_CLIENT"; //CODE_BENEFICIARY_THIRD_PARTY
        public const string THPPayeeCode = "CLIENT_CODE";
        public const string Rate = "RATE";		//RATE
        public const string ValueDate = "SELL_BY_DATE";		//DATE_VALUE
        public const string DisbursementFlag = "CHARGE_FLAG";	//DISBURSEMENT
        public const string DisbursementAccount = "CHARGE_ACC";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "R_CHARGE_ACC_ID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "PAYMENT_MODE";	//METHOD_OF_PAYMENT
        /// <summary>
        /// PAYMENT_MODE_BEN is the string for MethodOfPaymentComment, next to PAYMENT_MODE for
        /// MethodOfPayment.
        /// </summary>
        public const string MethodOfPaymentComment = "PAYMENT_MODE_BEN";
        public const string CurrencyBuyFlag = "CUR_PURCHASE_FLAG";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CUR_PURCHASE_REF";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CUR_PURCHASE_DATE";	//DATE_BUY_CURRENCY
        public const string CommercialFunction = "TRADING_CODE";//COMMERCIAL_FUNCTION
        public const string FinancingFlag = "FIN_TRANSFER_FLAG";//FINANCING_TRANSFER
        /// <summary>
        /// InterestRate maps to RATE_CODE, not RATE, which belongs to Rate; keep the two apart when
        /// editing either.
        /// </summary>
        public const string InterestRate = "RATE_CODE";//INTEREST_RATE
        public const string InterestMargin = "MARGIN";//MARGIN
        public const string TicketFlag = "TICKET_FLAG";
        public const string ConfirmFlag = "CONFIRM_FLAG";
        public const string RemittanceFlag = "DEPOSIT_FLAG";
        public const string CommercialTransferID = "COMMERC_TRANSFER_ID";
        public const string SiteNumber = "SITE_NUMBER";
        public const string TransactionNumber = "PAYMENT_CODE";
        public const string BeneficiaryTHPOccasionalFlag = "BEN_THP_EXTRA_FLAG";
    }

    /// <summary>
    /// Columns for commercial invoices, declared in the same member order as
    /// CommercialInvoiceAttributes.
    /// </summary>
    public class CommercialInvoiceFields
    {
        public const string Type = "INVOICE_TYPE_CODE";
        /// <summary>
        /// Direction maps to EXP_REC_FLAG and Status to ACCEPTANCE_FLAG, so these column names do
        /// not echo the attribute names.
        /// </summary>
        public const string Direction = "EXP_REC_FLAG";
        public const string InternalReference = "INTERNAL_CODE";
        public const string BeneficiaryReference = "BENEFICIARY_REF";
        public const string IssueDate = "EMISSION_DATE";
        public const string PaymentAmount = "PAYMENT_AMOUNT";
        public const string InvoiceAmount = "INVOICE_AMOUNT";
        public const string DiscrepancyJustification = "JUSTIFICATION_FLAG";
        public const string Status = "ACCEPTANCE_FLAG";
        public const string MethodOfCommunication = "COMMUNIC_BY";

        public const string CommercialInvoiceID = "COMMERC_INVOICES_ID";
        public const string SiteNumber = "SITE_NUMBER";
        public const string TransactionNumber = "PAYMENT_CODE";
        /// <summary>
        /// LINE_NB sets this class apart from the transfer field classes, none of which declare a
        /// line number.
        /// </summary>
        public const string LineNumber = "LINE_NB";
    }

    /// <summary>
    /// Columns for domestic treasury transfers. Members come in a different order from
    /// DomesticTreasuryTransferAttributes, for example ApplicantSuffix sits near the end here, so
    /// match the two by name, not by position.
    /// </summary>
    public class DomesticTreasuryTransferFields
    {
        public const string ApplicantCode = "BENEFICIARY_CMP"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "BRANCH_CODE";	//CODE_BRANCH
        public const string Rate = "RATE";
        public const string ValueDate = "SELL_BY_DATE";	//DATE_VALUE
        public const string Purpose = "AIM";		//OBJECT
        public const string DisbursementFlag = "CHARGE_FLAG";	//DISBURSEMENT
        public const string MethodOfPayment = "PAYMENT_MODE";	//METHOD_OF_PAYMENT
        public const string PayeeReminderFlag = "PAID_WARN_FLAG";
        public const string PayeeReminderMode = "PAID_WARN_MODE";
        public const string PayeeReminderNumber = "PAID_WARN_CODE";
        public const string PayeeBankReminderFlag = "WARN_BANK_FLAG"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "WARN_BANK_MODE";
        public const string PayeeBankReminderNumber = "WARN_BANK_CODE";
        public const string ContractSettlementFlag = "CONTRACT_PAY";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "INTRA_GROUP_PAY";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "IDENT_FLAG"; //BENEFICIARY_ID_REQUIRED
        public const string ExclusiveSettlementFlag = "PAY_EXC_FLAG";	//PAYMENT_EXCLUSIVE SETTLEMENT
        public const string Invoice1 = "INVOICE1";
        public const string Invoice2 = "INVOICE2";
        public const string Invoice3 = "INVOICE3";
        public const string Invoice4 = "INVOICE4";
        public const string Invoice5 = "INVOICE5";
        public const string Invoice6 = "INVOICE6";
        public const string Invoice7 = "INVOICE7";
        public const string PriorityFlag = "PRIORITY";
        public const string RTGSFlag = "RTGS_FLAG";		//HIGH_PRIORITY
        public const string FreeText3 = "VARIOUS_LINE3";	//VARIOUS_DATA_LINE
        public const string ApplicantSuffix = "BENEFICIARY_SUFF";
        public const string CompanySuffix = "CMP_SUFF";
        public const string TicketFlag = "TICKET_FLAG";
        public const string ConfirmFlag = "CONFIRM_FLAG";
        public const string RemittanceFlag = "DEPOSIT_FLAG";
        public const string DomesticTreasuryTransferID = "CASH_TRANSFER_ID"; //ID_CASH_TRANSFER
        public const string SiteNumber = "SITE_NUMBER";
        public const string TransactionNumber = "PAYMENT_CODE";
    }

    /// <summary>
    /// Columns for international treasury transfers. For every member name it shares with
    /// InternationalTransferFields, the value is the same, including PAYM_EXC_FLAG and PAID_WARN;
    /// only the ID members differ.
    /// </summary>
    public class InternationalTreasuryTransferFields
    {
        public const string ApplicantCode = "BENEFICIARY_CMP"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "BRANCH_CODE";	//CODE_BRANCH
        /// <summary>
        /// BEN_CASH_CMP is the column for CmpBeneficiaryCode, and this class declares no
        /// THPBeneficiaryCode or THPPayeeCode.
        /// </summary>
        public const string CmpBeneficiaryCode = "BEN_CASH_CMP";
        public const string CorrespondentBranchCode = "OCC_BRANCH";		//CODE_OCCASIONAL_BRANCH
        public const string CorrespondentBICCode = "CORRESPONDENT";		//CORRESPONDENT
        public const string Rate = "RATE";		//RATE
        public const string AmountInTransactionCurrencyFlag = "AMOUNT_FLAG"; //AMOUNT_TRANSACTION_CURRENCY
        public const string ValueDate = "SELL_BY_DATE";
        public const string DisbursementFlag = "CHARGE_FLAG";	//DISBURSEMENT
        public const string DisbursementAccount = "CHARGE_ACC";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "R_CHARGE_ACC_ID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "PAYMENT_MODE";	//METHOD_OF_PAYMENT
        public const string CurrencyBuyFlag = "CUR_PURCHASE_FLAG";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CUR_PURCHASE_REF";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CUR_PURCHASE_DATE";	//DATE_BUY_CURRENCY
        public const string Purpose = "AIM";			//EXTRACT_TRANSFER MATCHING PURPOSE  CART, SWIFT 
        public const string PayeeReminderFlag = "PAID_WARN";
        public const string PayeeReminderMode = "PAID_WARN_MODE";
        public const string PayeeReminderNumber = "PAID_WARN_CODE";
        public const string PayeeBankReminderFlag = "WARN_BANK_FLAG"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "WARN_BANK_MODE";
        public const string PayeeBankReminderNumber = "WARN_BANK_CODE";
        public const string ContractSettlementFlag = "CONTRACT_PAY";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "INTRA_GROUP_PAY";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "IDENT_FLAG"; //BENEFICIARY_ID_REQUIRED
        public const string ExclusiveSettlementFlag = "PAYM_EXC_FLAG";	//PAYMENT_EXCLUSIVE SETTLEMENT
        public const string PriorityFlag = "PRIORITY";
        public const string NettingFlag = "SET_OFF_FLAG";	//OFFSETTING
        public const string RTGSFlag = "RTGS_FLAG";
        public const string BilateralInstructionFlag = "INSTRUCTION_FLAG"; // BILATERAL_INSTRUCTION
        public const string BilateralInstructionText = "INSTRUCTION_TEXT";
        public const string ApplicantSuffix = "BENEFICIARY_SUFF"; 
        public const string CompanySuffix = "CMP_SUFF";
        public const string TicketFlag = "TICKET_FLAG";
        public const string ConfirmFlag = "CONFIRM_FLAG";
        public const string RemittanceFlag = "DEPOSIT_FLAG";

        public const string InternationalTreasuryTransferID = "INTRAGRP_TRANSFER_ID";
        public const string SiteNumber = "SITE_NUMBER";
        public const string TransactionNumber = "PAYMENT_CODE";
        public const string CorrespondentOccasionalFlag = "OCC_FLAG";
    }
}
