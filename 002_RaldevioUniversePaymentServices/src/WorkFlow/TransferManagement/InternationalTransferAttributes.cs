/*
 * Defines five classes of string constants that name the attributes of international, domestic
 * treasury, international treasury and commercial transfers, and of commercial invoices. Each
 * class largely shares its member names with the Fields class of the same prefix in
 * InternationalTransferFields.cs, whose values are upper-case column-style names. The shared
 * member name links an attribute key to its column string. Type suffixes such as Int, DomTre,
 * IntTre and Com appear on some keys and not on others, so two classes can return the same string
 * for one member name.
 */
using System;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class InternationalTransferAttributes
    {
        /// <summary>
        /// The Int suffix makes this one of six distinct ApplicantCode strings: ApplicantCodeDom,
        /// ApplicantCodeInt, ApplicantCodeDomTre, ApplicantCodeIntTre, ApplicantCodeCom and the
        /// plain ApplicantCode in PaymentOrderAttributes.
        /// </summary>
        public const string ApplicantCode = "ApplicantCodeInt"; //CODE_BENEFICIARY_COMPANY
        /// <summary>
        /// IssuingBranch has the same value in every transfer attribute class and in
        /// PaymentOrderAttributes, so it is one shared key whichever class supplies it.
        /// </summary>
        public const string IssuingBranch = "IssuingBranch";	//CODE_BRANCH
        public const string ApplicantSuffix = "ApplicantSuffix"; 
        public const string CompanySuffix = "CompanySuffix";
        /// <summary>
        /// THPBeneficiaryCode and THPPayeeCode take the Int suffix here and Com in
        /// CommercialTransferAttributes. Both field classes map them to BENEFICIARY_CLIENT and
        /// CLIENT_CODE.
        /// </summary>
        public const string THPBeneficiaryCode = "THPBeneficiaryCodeInt"; //CODE_BENEFICIARY_THIRD_PARTY
        public const string THPPayeeCode = "THPPayeeCodeInt";
        public const string CorrespondentBranchCode = "CorrespondentBranchCode";		//CODE_OCCASIONAL_BRANCH
        public const string CorrespondentBICCode = "CorrespondentBICCode";		//CORRESPONDENT
        public const string AmountInTransactionCurrencyFlag = "AmountInTransactionCurrencyFlag"; //AMOUNT_TRANSACTION_CURRENCY
        public const string ValueDate = "ValueDateInt";		//DATE_VALUE_BUY_SELL
        public const string DisbursementFlag = "DisbursementFlag";	//DISBURSEMENT
        /// <summary>
        /// DisbursementAccount has no suffix here, unlike DisbursementAccountIntTre and
        /// DisbursementAccountCom, so it equals PaymentOrderAttributes.DisbursementAccount.
        /// DisbursementAccountID is the same string in every class that declares it.
        /// </summary>
        public const string DisbursementAccount = "DisbursementAccount";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "DisbursementAccountID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "MethodOfPayment";	//METHOD_OF_PAYMENT
        public const string CurrencyBuyFlag = "CurrencyBuyFlag";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CurrencyBuyReference";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CurrencyBuyDate";	//DATE_BUY_CURRENCY
        /// <summary>
        /// Purpose2 and Purpose further down are separate keys, which InternationalTransferFields
        /// maps to PURPOSE2 and AIM.
        /// </summary>
        public const string Purpose2 = "Purpose2";			//EXTRACT_TRANSFER MATCHING PURPOSE  CART, SWIFT 
        /// <summary>
        /// PayeeReminder and PayeeBankReminder each come as Flag, Mode and Number keys. The six
        /// strings are identical across the domestic, international and both treasury attribute
        /// classes.
        /// </summary>
        public const string PayeeReminderFlag = "PayeeReminderFlag";
        public const string PayeeReminderMode = "PayeeReminderMode";
        public const string PayeeReminderNumber = "PayeeReminderNumber";
        public const string PayeeBankReminderFlag = "PayeeBankReminderFlag"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "PayeeBankReminderMode";
        public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
        public const string ContractSettlementFlag = "ContractSettlementFlag";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "IntercompanyFlag";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag"; //BENEFICIARY_ID_REQUIRED
        public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";	//PAYMENT_EXCLUSIVE SETTLEMENT
        public const string PriorityFlag = "PriorityFlag";
        public const string NettingFlag = "NettingFlag";	//OFFSETTING
        public const string RTGSFlag = "RTGSFlag";
        /// <summary>
        /// The instruction text key goes with its flag. Both are declared only here and in
        /// InternationalTreasuryTransferAttributes.
        /// </summary>
        public const string BilateralInstructionFlag = "BilateralInstructionFlag"; // BILATERAL_INSTRUCTION
        public const string BilateralInstructionText = "BilateralInstructionText";

        public const string TicketFlag = "TicketFlag";
        public const string ConfirmFlag = "ConfirmFlag";
        public const string RemittanceFlag = "RemittanceFlag";

        public const string InternationalTransferID = "InternationalTransferID";
        /// <summary>
        /// SiteNumber and TransactionNumber carry no suffix here, unlike SiteNumberDom,
        /// SiteNumberDomTre, SiteNumberIntTre and SiteNumberCom. So they equal the keys in
        /// CommercialInvoiceAttributes, and SiteNumber also equals
        /// PaymentOrderAttributes.SiteNumber.
        /// </summary>
        public const string SiteNumber = "SiteNumber";
        public const string TransactionNumber = "TransactionNumber";
        /// <summary>
        /// CorrespondentOccasionalFlag also appears in InternationalTreasuryTransferAttributes, and
        /// BeneficiaryTHPOccasionalFlag in PaymentOrderAttributes, with the same strings.
        /// </summary>
        public const string CorrespondentOccasionalFlag = "CorrespondentOccasionalFlag";
        public const string BeneficiaryTHPOccasionalFlag = "BeneficiaryTHPOccasionalFlag";
        /// <summary>
        /// Purpose is unsuffixed here, so it equals PaymentOrderAttributes.Purpose, while the
        /// domestic classes use PurposeDom and PurposeDomTre.
        /// </summary>
        public const string Purpose = "Purpose"; //OBJECTIVE
        public const string Direct = "Direct";
        public const string BenefRef = "BenefRef";

        public const string GoodsPurchase = "GoodsPurchase";
        //SWIFT
        public const string NIF = "NIF";
        public const string NOF = "NOF";
        public const string ISINCode = "ISINCode";
    }

    /// <summary>
    /// Keys for domestic treasury transfers. ApplicantCode, ValueDate, Purpose, SiteNumber and
    /// TransactionNumber carry the DomTre suffix. Unlike the international classes, it has no
    /// correspondent, currency-purchase or disbursement-account keys.
    /// </summary>
    public class DomesticTreasuryTransferAttributes
    {
        public const string ApplicantCode = "ApplicantCodeDomTre"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "IssuingBranch";	//CODE_BRANCH
        public const string ApplicantSuffix = "ApplicantSuffix";
        public const string CompanySuffix = "CompanySuffix";
        public const string ValueDate = "ValueDateDomTre";		//DATE_VALUE
        public const string Purpose = "PurposeDomTre";			//OBJECT
        public const string DisbursementFlag = "DisbursementFlag";	//DISBURSEMENT
        public const string MethodOfPayment = "MethodOfPayment";	//METHOD_OF_PAYMENT
        public const string PayeeReminderFlag = "PayeeReminderFlag";
        public const string PayeeReminderMode = "PayeeReminderMode";
        public const string PayeeReminderNumber = "PayeeReminderNumber";
        public const string PayeeBankReminderFlag = "PayeeBankReminderFlag"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "PayeeBankReminderMode";
        public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
        public const string ContractSettlementFlag = "ContractSettlementFlag";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "IntercompanyFlag";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag"; //BENEFICIARY_ID_REQUIRED
        public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";	//PAYMENT_EXCLUSIVE SETTLEMENT
        /// <summary>
        /// Seven invoice keys, Invoice1 to Invoice7, match INVOICE1 to INVOICE7 in
        /// DomesticTreasuryTransferFields. InternationalTransferFields declares INVOICE1 to
        /// INVOICE6, and its attribute class declares none.
        /// </summary>
        public const string Invoice1 = "Invoice1";
        public const string Invoice2 = "Invoice2";
        public const string Invoice3 = "Invoice3";
        public const string Invoice4 = "Invoice4";
        public const string Invoice5 = "Invoice5";
        public const string Invoice6 = "Invoice6";
        public const string Invoice7 = "Invoice7";
        public const string PriorityFlag = "PriorityFlag";
        public const string RTGSFlag = "RTGSFlag";		//HIGH_PRIORITY
        public const string FreeText3 = "FreeText3";	//VARIOUS_DATA_LINE
        public const string TicketFlag = "TicketFlag";
        public const string ConfirmFlag = "ConfirmFlag";
        public const string RemittanceFlag = "RemittanceFlag";

        /// <summary>
        /// The ID key has no suffix but its member name belongs to this class alone;
        /// DomesticTreasuryTransferFields maps it to CASH_TRANSFER_ID.
        /// </summary>
        public const string DomesticTreasuryTransferID = "DomesticTreasuryTransferID"; //ID_CASH_TRANSFER
        public const string SiteNumber = "SiteNumberDomTre";
        public const string TransactionNumber = "TransactionNumberDomTre";
    }

    /// <summary>
    /// Keys for international treasury transfers. It has CmpBeneficiaryCode in place of the THP
    /// beneficiary and payee keys, and it has no Purpose key, although its field class declares
    /// one.
    /// </summary>
    public class InternationalTreasuryTransferAttributes
    {
        public const string ApplicantCode = "ApplicantCodeIntTre"; //CODE_BENEFICIARY_COMPANY
        public const string IssuingBranch = "IssuingBranch";	//CODE_BRANCH
        /// <summary>
        /// CmpBeneficiaryCodeIntTre is a different string from
        /// PaymentOrderAttributes.CmpBeneficiaryCode; the field class maps it to BEN_CASH_CMP.
        /// </summary>
        public const string CmpBeneficiaryCode = "CmpBeneficiaryCodeIntTre";
        public const string CorrespondentBranchCode = "CorrespondentBranchCode";		//CODE_OCCASIONAL_BRANCH
        public const string CorrespondentBICCode = "CorrespondentBICCode";		//CORRESPONDENT
        public const string AmountInTransactionCurrencyFlag = "AmountInTransactionCurrencyFlag"; //AMOUNT_TRANSACTION_CURRENCY
        public const string ValueDate = "ValueDateIntTre";
        public const string DisbursementFlag = "DisbursementFlag";	//DISBURSEMENT
        public const string DisbursementAccount = "DisbursementAccountIntTre";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "DisbursementAccountID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "MethodOfPayment";	//METHOD_OF_PAYMENT
        public const string CurrencyBuyFlag = "CurrencyBuyFlag";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CurrencyBuyReference";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CurrencyBuyDate";	//DATE_BUY_CURRENCY
        public const string PayeeReminderFlag = "PayeeReminderFlag";
        public const string PayeeReminderMode = "PayeeReminderMode";
        public const string PayeeReminderNumber = "PayeeReminderNumber";
        public const string PayeeBankReminderFlag = "PayeeBankReminderFlag"; //PAYEE_BANK_REMIND
        public const string PayeeBankReminderMode = "PayeeBankReminderMode";
        public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
        public const string ContractSettlementFlag = "ContractSettlementFlag";	//CONTRACT_REGLEMENT
        public const string IntercompanyFlag = "IntercompanyFlag";	//INTRA_GROUP_PAYMENT
        public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag"; //BENEFICIARY_ID_REQUIRED
        public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";	//PAYMENT_EXCLUSIVE SETTLEMENT
        public const string PriorityFlag = "PriorityFlag";
        public const string NettingFlag = "NettingFlag";	//OFFSETTING
        public const string RTGSFlag = "RTGSFlag";
        public const string BilateralInstructionFlag = "BilateralInstructionFlag"; // BILATERAL_INSTRUCTION
        public const string BilateralInstructionText = "BilateralInstructionText";
        public const string ApplicantSuffix = "ApplicantSuffix"; 
        public const string CompanySuffix = "CompanySuffix";
        public const string TicketFlag = "TicketFlag";
        public const string ConfirmFlag = "ConfirmFlag";
        public const string RemittanceFlag = "RemittanceFlag";

        /// <summary>
        /// InternationalTreasuryTransferFields maps this ID key to INTRAGRP_TRANSFER_ID.
        /// </summary>
        public const string InternationalTreasuryTransferID = "InternationalTreasuryTransferID";
        public const string SiteNumber = "SiteNumberIntTre";
        public const string TransactionNumber = "TransactionNumberIntTre";
        public const string CorrespondentOccasionalFlag = "CorrespondentOccasionalFlag";
    }

    /// <summary>
    /// Keys for commercial transfers. It has no reminder, settlement, priority or suffix keys. It
    /// adds a method-of-payment comment and the financing group of CommercialFunction,
    /// FinancingFlag, InterestRate and InterestMargin.
    /// </summary>
    public class CommercialTransferAttributes
    {
        public const string ApplicantCode = "ApplicantCodeCom";	//BENEFICIARY_CMP
        public const string IssuingBranch = "IssuingBranch";	//CODE_BRANCH
        public const string THPBeneficiaryCode = "THPBeneficiaryCodeCom";	//BENEFICIARY_CLIENT
        public const string THPPayeeCode = "THPPayeeCodeCom";		//CLIENT_CODE
        public const string ValueDate = "ValueDateCom";		//DATE_VALUE
        public const string DisbursementFlag = "DisbursementFlag";	//DISBURSEMENT
        public const string DisbursementAccount = "DisbursementAccountCom";	//DISBURSEMENT_ACCOUNT
        public const string DisbursementAccountID = "DisbursementAccountID";	//DISBURSEMENT_ACCOUNT
        public const string MethodOfPayment = "MethodOfPayment";	//METHOD_OF_PAYMENT
        public const string MethodOfPaymentComment = "MethodOfPaymentComment";	//METHOD_OF_PAYMENT Comment
        public const string CurrencyBuyFlag = "CurrencyBuyFlag";	//CURRENCY_ORIGIN
        public const string CurrencyBuyReference = "CurrencyBuyReference";	//REFERENCE_CURRENCY_ORIGIN
        public const string CurrencyBuyDate = "CurrencyBuyDate";	//DATE_BUY_CURRENCY
        public const string CommercialFunction = "CommercialFunction";
        public const string FinancingFlag = "FinancingFlag";
        public const string InterestRate = "InterestRate";
        public const string InterestMargin = "InterestMargin";
        /// <summary>
        /// TicketFlagCom is the only suffixed TicketFlag; every other attribute class, and
        /// PaymentOrderAttributes, uses TicketFlag. CommercialTransferFields still maps it to
        /// TICKET_FLAG like the other field classes.
        /// </summary>
        public const string TicketFlag = "TicketFlagCom";
        public const string ConfirmFlag = "ConfirmFlag";
        public const string RemittanceFlag = "RemittanceFlag";

        public const string CommercialTransferID = "CommercialTransferID";
        public const string SiteNumber = "SiteNumberCom";
        public const string TransactionNumber = "TransactionNumberCom";
    }

    /// <summary>
    /// Keys for commercial invoices use plain names such as Type and Status, so Status is the same
    /// string as PaymentOrderAttributes.Status.
    /// </summary>
    public class CommercialInvoiceAttributes
    {
        public const string Type = "Type";
        public const string Direction = "Direction";
        public const string InternalReference = "InternalReference";
        public const string BeneficiaryReference = "BeneficiaryReference";
        public const string IssueDate = "IssueDate";
        /// <summary>
        /// PaymentAmount and InvoiceAmount are separate keys. CommercialInvoiceFields maps the
        /// following DiscrepancyJustification to JUSTIFICATION_FLAG.
        /// </summary>
        public const string PaymentAmount = "PaymentAmount";
        public const string InvoiceAmount = "InvoiceAmount";
        public const string DiscrepancyJustification = "DiscrepancyJustification";
        public const string Status = "Status";
        public const string MethodOfCommunication = "MethodOfCommunication";

        public const string CommercialInvoiceID = "CommercialInvoiceID";
        public const string SiteNumber = "SiteNumber";
        public const string TransactionNumber = "TransactionNumber";
        public const string LineNumber = "LineNumber";
    }
}
