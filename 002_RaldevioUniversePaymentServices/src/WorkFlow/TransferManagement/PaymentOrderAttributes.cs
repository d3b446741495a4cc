/*
 * Names the attribute keys of a payment order as string constants with no transfer-type suffix.
 * They cover status, parties, debit and payee accounts, dates, purpose and reasons, free text, the
 * signature stages, routing codes, flags, system keys and ten user fields. Several values equal
 * keys in the transfer attribute classes, for example IssuingBranch, TicketFlag and Purpose, so
 * the same string can be reached through either class.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class PaymentOrderAttributes
    {
        public const string Status = "Status";				//STATUS

        //Applicant-Payor-Payee affair reference
        public const string ApplicantCode = "ApplicantCode";	//BENEFICIARY_CMP
        /// <summary>
        /// The member is named PayerCode but its key string is CompanyCode; lookups by string must
        /// use CompanyCode.
        /// </summary>
        public const string PayerCode = "CompanyCode";		//PAYOR

        //Debit account
        public const string DebitAccount = "DebitAccount";		//DEBIT_ACCOUNT_NUMBER
        /// <summary>
        /// DebitAccount and DebitAccountID are separate keys, and the debit and THP payee accounts
        /// each have a separate LookupValue key as well.
        /// </summary>
        public const string DebitAccountID = "DebitAccountID";		//DEBIT_ACCOUNT_ID
        public const string DebitAccountCurrency = "DebitAccountCurrency";
        public const string DebitAccountLookupValue = "DebitAccountLookupValue";

        //THP account
        public const string THPBeneficiaryCode = "THPBeneficiaryCode";	//BENEFICIARY_CLIENT
        public const string THPPayeeCode = "THPPayeeCode";		//CLIENT_CODE
        public const string THPPayeeCurrencyCode = "THPPayeeCurrencyCode";	//BENEFICIARY_ACC_CUR
        public const string THPPayeeAccountID = "THPPayeeAccountID";	//ACCT_NUMBER_THIRTEENTH
        public const string THPPayeeAccountLookupValue = "THPPayeeAccountLookupValue";

        //CMP account
        public const string CmpBeneficiaryCode = "CmpBeneficiaryCode";	//BEN_CASH_CMP
        public const string CmpPayeeCode = "CmpPayeeCode";		//CODE_CLIENT
        public const string CmpPayeeAccount = "CmpPayeeAccount";	//TRANSF_INTRA_GRP_ACC_INT
        public const string CmpPayeeAccountID = "CmpPayeeAccountID";

        //dates
        public const string TransactionDate = "TransactionDate";	//TRANSACTION_DATE
        /// <summary>
        /// This unsuffixed ValueDate is distinct from ValueDateDom, ValueDateInt, ValueDateDomTre,
        /// ValueDateIntTre and ValueDateCom.
        /// </summary>
        public const string ValueDate = "ValueDate";			//SELL_BY_DATE


        public const string BudgetCode = "BudgetCode";		//BUDGET
        //Objet du paiement
        public const string Purpose = "Purpose";		//AIM
        //Motifs du paiement
        public const string Reasons = "Reasons";		//REASONS
        /// <summary>
        /// Reason1 to Reason4 sit beside the single Reasons key; all five are distinct strings.
        /// </summary>
        public const string Reason1 = "Reason1";		//REASON1
        public const string Reason2 = "Reason2";		//REASON2
        public const string Reason3 = "Reason3";		//REASON3
        public const string Reason4 = "Reason4";		//REASON4

        //commission account to be debited
        public const string DisbursementAccount = "DisbursementAccount";

        //Texte libre pour sortie de trace dans l'ordre
        public const string FreeText = "FreeText";			//VARIOUS_DATA
        /// <summary>
        /// FreeText1 and FreeText2 follow FreeText. FreeText3 is declared only in the domestic and
        /// domestic treasury attribute classes.
        /// </summary>
        public const string FreeText1 = "FreeText1";			//VARIOUS_DATA_LINE2
        public const string FreeText2 = "FreeText2";			//VARIOUS_DATA_LINE2

        //signatures et dates
        public const string Creation = "Creation";			//CREATION_DATE
        /// <summary>
        /// Six stages each have a date key and a UserID key formed by appending UserID: Creation,
        /// Update, Validation, Permission, Preparation and Delivery. For example, Validation pairs
        /// with ValidationUserID.
        /// </summary>
        public const string CreationUserID = "CreationUserID";		//ID_USER_CRE
        public const string Update = "Update";			//MODIFICATION_DATE
        public const string UpdateUserID = "UpdateUserID";		//ID_USER_UPD
        public const string Validation = "Validation";		//VALIDATION_DATE
        public const string ValidationUserID = "ValidationUserID";	//ID_USER_VAL
        public const string Permission = "Permission";		//PERMISSION_DATE
        public const string PermissionUserID = "PermissionUserID";	//ID_USER_PER
        public const string Preparation = "Preparation";		//PREPARATION_DATE
        public const string PreparationUserID = "PreparationUserID";	//ID_USER_PRE
        public const string Delivery = "Delivery";			//DELIVERY_DATE
        public const string DeliveryUserID = "DeliveryUserID";		//ID_USER_DEL

        public const string Source = "Source";			//TRANSF_SOURCE
        public const string OriginText = "OriginText";		//STRAIGHT_THROUGH_PROC?
        public const string TicketFlag = "TicketFlag";		//TICKET_FLAG
        /// <summary>
        /// SigningDate stands outside the six stage pairs and has no matching UserID key.
        /// </summary>
        public const string SigningDate = "SigningDate";

        public const string SendingDate = "SendingDate";		//DATE_TRANSMITTED
        public const string PaymentDate = "PaymentDate";		//PAYMENT_DATE

        public const string CountryCode = "CountryCode";
        public const string EconomicCode = "EconomicCode";

        //system key
        public const string PaymentID = "PaymentID";
        /// <summary>
        /// SiteNumber here equals the unsuffixed SiteNumber in InternationalTransferAttributes and
        /// CommercialInvoiceAttributes.
        /// </summary>
        public const string SiteNumber = "SiteNumber";
        public const string TransactionCategory = "TransactionCategory";
        public const string RemittanceNumber = "RemittanceNumber";  //regroupement
        public const string RemittanceSiteNumber = "RemittanceSiteNumber";  //regroupement

        public const string FormatCode = "FormatCode";  // FORMAT_CODE
        public const string RegimeCode = "RegimeCode";  // REGIME_CODE
        public const string ProtocolCode = "ProtocolCode";	// PROTOCOL_CODE
        public const string Correspondence = "Correspondence";	//CORRESPONDENCE

        public const string AdjustFlag = "AdjustFlag";		//AJUST_FLAG
        public const string CashFlag = "CashFlag";			//CASH_FLAG
        /// <summary>
        /// THPOccasionalFlag and BeneficiaryTHPOccasionalFlag are different strings despite sharing
        /// a trailing comment. Only the second also appears in InternationalTransferAttributes.
        /// </summary>
        public const string THPOccasionalFlag = "THPOccasionalFlag";		//THP_EXTRA_FLAG
        public const string BeneficiaryTHPOccasionalFlag = "BeneficiaryTHPOccasionalFlag";		//THP_EXTRA_FLAG

        public const string Rank = "Rank";

        public const string ExportedFlag = "ExportedFlag";		//EXPORT_FLAG

        //custom fields
        public const string UserField1 = "ZU_01";			//USER_INSPIRE_1
        /// <summary>
        /// User field keys run from ZU_01 to ZU_10 with two-digit zero padding. A key built from a
        /// number needs both digits: 2 gives ZU_02, and 10 gives ZU_10.
        /// </summary>
        public const string UserField2 = "ZU_02";			//USER_INSPIRE_2
        public const string UserField3 = "ZU_03";			//USER_INSPIRE_3
        public const string UserField4 = "ZU_04";			//USER_INSPIRE_4
        public const string UserField5 = "ZU_05";			//USER_INSPIRE_5
        public const string UserField6 = "ZU_06";			//USER_INSPIRE_6
        public const string UserField7 = "ZU_07";			//USER_INSPIRE_7
        public const string UserField8 = "ZU_08";			//USER_INSPIRE_8
        public const string UserField9 = "ZU_09";			//USER_INSPIRE_9
        public const string UserField10 = "ZU_10";			//USER_INSPIRE_10
        public const string IssuingBranch = "IssuingBranch";		//CODE_BRANCH        added for change of the default value mecanism
    }
}
