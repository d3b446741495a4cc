/*
 * Holds two parallel sets of string constants for international treasury templates.
 * InternationalTreasuryTemplateDBFields gives the table name INTRAGRP_MODEL and its column names.
 * InternationalTreasuryTemplateAttributes gives an attribute name for the same fields, and each
 * attribute's value equals its member name. Most members appear in both classes under the same
 * name, so code can pair an attribute with its column by member name. TableName, Reason1 to
 * Reason4, FreeText1 and FreeText2 exist only in the column class. Because these are const, their
 * values are compiled into callers, so callers must be rebuilt after any change.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// This class contains the database fields of the international treasury templates
	/// </summary>
	public class InternationalTreasuryTemplateDBFields
	{
        /// <summary>
        /// Name of the template table that the column constants below belong to.
        /// </summary>
        public const string TableName = "INTRAGRP_MODEL";

        /// <summary>
        /// These two columns are grouped apart from the rest and have matching attribute constants.
        /// </summary>
        public const string TemplateCode = "MODEL_CODE";
        public const string CurrencyCode = "CUR_CODE";

        /// <summary>
        /// Several column names differ from member names: ApplicantCode maps to BENEFICIARY_CMP,
        /// IssuingBranch to BRANCH_CODE and ValueDate to SELL_BY_DATE, the same columns the
        /// transfer accessor reads.
        /// </summary>
        public const string Description = "DESCRIPTION";
        public const string TransactionCode = "TRANSACTION_CODE";
        public const string CompanyCode = "CMP_CODE";
        public const string ApplicantCode = "BENEFICIARY_CMP";
        public const string IssuingBranch = "BRANCH_CODE";
        public const string DebitAccount = "ACC_CODE";
        public const string CorrespondentBICCode = "CORRESPONDENT";
        public const string Rate = "RATE";
        public const string ValueDate = "SELL_BY_DATE";
        public const string BudgetCode = "BUDGET_CODE";
        /// <summary>
        /// The four reason lines map to PURPOSE_LINE1 through PURPOSE_LINE4 and have no attribute
        /// counterpart.
        /// </summary>
        public const string Reason1 = "PURPOSE_LINE1";
        public const string Reason2 = "PURPOSE_LINE2";
        public const string Reason3 = "PURPOSE_LINE3";
        public const string Reason4 = "PURPOSE_LINE4";
        public const string DisbursementFlag = "CHARGE_FLAG";
        public const string DisbursementAccount = "CHARGE_ACC";
        public const string MethodOfPayment = "PAYMENT_MODE";
        /// <summary>
        /// The template column is CUR_PURCHASE, unlike the CUR_PURCHASE_FLAG column read by the
        /// transfer accessor, so column names cannot be copied between the two tables.
        /// </summary>
        public const string CurrencyBuyFlag = "CUR_PURCHASE";
        public const string CurrencyBuyReference = "CUR_PURCHASE_REF";
        public const string CurrencyBuyDate = "CUR_PURCHASE_DATE";
        public const string PayeeReminderFlag = "PAID_WARN";
        public const string PayeeReminderMode = "PAID_WARN_MODE";
        public const string PayeeReminderNumber = "PAID_WARN_CODE";
        public const string PayeeBankReminderFlag = "WARN_BANK_FLAG";
        public const string PayeeBankReminderMode = "WARN_BANK_MODE";
        public const string PayeeBankReminderNumber = "WARN_BANK_CODE";
        public const string ContractSettlementFlag = "CONTRACT_PAY";
        public const string IntercompanyFlag = "INTRA_GROUP_PAY";
        /// <summary>
        /// Several template columns are spelled differently from the transfer columns: netting uses
        /// SETT_OFF_FLAG rather than SET_OFF_FLAG. Further down, IDENT_NEEDED_FLAG and
        /// PAYMENT_EXC_FLAG stand where the transfer table uses IDENT_FLAG and PAYM_EXC_FLAG.
        /// </summary>
        public const string NettingFlag = "SETT_OFF_FLAG";
        public const string PriorityFlag = "PRIORITY";
        public const string RTGSFlag = "RTGS_FLAG";
        public const string BilateralInstructionFlag = "INSTRUCTION_FLAG";
        public const string BilateralInstructionText = "INSTRUCTION_TEXT";
        public const string BeneficiaryIDRequiredFlag = "IDENT_NEEDED_FLAG";
        public const string ExclusiveSettlementFlag = "PAYMENT_EXC_FLAG";
        /// <summary>
        /// The two free-text columns have no attribute counterpart.
        /// </summary>
        public const string FreeText1 = "VARIOUS_LINE1";
        public const string FreeText2 = "VARIOUS_LINE2";
        public const string EconomicCode = "ECO_CODE";
        public const string CountryCode = "COUNTRY_CODE";
        public const string CorrespondentOccasionalFlag = "OCC_FLAG";
        public const string CorrespondentBranchCode = "OCC_BRANCH";
        public const string LinkNumber = "LINK_NUMBER";
        /// <summary>
        /// The Cmp* members map to CASH_-prefixed columns. For example, CmpPayeeCode is CASH_CMP
        /// and CmpBeneficiaryCode is BEN_CASH_CMP.
        /// </summary>
        public const string CmpPayeeAccount = "CASH_ACC";
        public const string CmpBeneficiaryCode = "BEN_CASH_CMP";
        public const string CmpPayeeCode = "CASH_CMP";
        /// <summary>
        /// The R_-prefixed columns hold account ids next to the code columns above:
        /// R_CASH_ACCOUNT_ID pairs with CASH_ACC, and R_CHARGE_ACC_ID with CHARGE_ACC.
        /// </summary>
        public const string CmpPayeeAccountID = "R_CASH_ACCOUNT_ID";
        public const string DisbursementAccountID = "R_CHARGE_ACC_ID";
        public const string DebitAccountID = "R_ACCOUNT_ID";

        /// <summary>
        /// ZU_01 to ZU_10 use the member name as the column name, and the attribute class repeats
        /// the same ten strings.
        /// </summary>
        public const string ZU_01 = "ZU_01";
        public const string ZU_02 = "ZU_02";
        public const string ZU_03 = "ZU_03";
        public const string ZU_04 = "ZU_04";
        public const string ZU_05 = "ZU_05";
        public const string ZU_06 = "ZU_06";
        public const string ZU_07 = "ZU_07";
        public const string ZU_08 = "ZU_08";
        public const string ZU_09 = "ZU_09";
        public const string ZU_10 = "ZU_10";

        /// <summary>
        /// Purpose maps to AIM, the column the transfer accessor reads for GetPurposeInt.
        /// </summary>
        public const string Purpose = "AIM";
    }

	/// <summary>
	/// This class contains the attributes to identify fields
	/// </summary>
	public class InternationalTreasuryTemplateAttributes
	{
        /// <summary>
        /// Attribute values repeat their own member names, so renaming a member here without
        /// changing its string keeps the old attribute name.
        /// </summary>
        public const string TemplateCode = "TemplateCode";  
        public const string CurrencyCode = "CurrencyCode";

        public const string Description = "Description";
        public const string TransactionCode = "TransactionCode";
        public const string CompanyCode = "CompanyCode";
        public const string ApplicantCode = "ApplicantCode";
        public const string IssuingBranch = "IssuingBranch";
        public const string DebitAccount = "DebitAccount";
        public const string CorrespondentBICCode = "CorrespondentBICCode";
        public const string Rate = "Rate";
        public const string ValueDate = "ValueDate";
        public const string BudgetCode = "BudgetCode";
        /// <summary>
        /// No attributes exist for Reason1 to Reason4, which lie between BudgetCode and
        /// DisbursementFlag in the column class.
        /// </summary>
        public const string DisbursementFlag = "DisbursementFlag";
        public const string DisbursementAccount = "DisbursementAccount";
        public const string MethodOfPayment = "MethodOfPayment";
        public const string CurrencyBuyFlag = "CurrencyBuyFlag";
        public const string CurrencyBuyReference = "CurrencyBuyReference";
        public const string CurrencyBuyDate = "CurrencyBuyDate";
        public const string PayeeReminderFlag = "PayeeReminderFlag";
        public const string PayeeReminderMode = "PayeeReminderMode";
        public const string PayeeReminderNumber = "PayeeReminderNumber";
        public const string PayeeBankReminderFlag = "PayeeBankReminderFlag";
        public const string PayeeBankReminderMode = "PayeeBankReminderMode";
        public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
        public const string ContractSettlementFlag = "ContractSettlementFlag";
        public const string IntercompanyFlag = "IntercompanyFlag";
        public const string NettingFlag = "NettingFlag";
        public const string PriorityFlag = "PriorityFlag";
        public const string RTGSFlag = "RTGSFlag";
        public const string BilateralInstructionFlag = "BilateralInstructionFlag";
        public const string BilateralInstructionText = "BilateralInstructionText";
        public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag";
        public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";
        /// <summary>
        /// FreeText1 and FreeText2 are skipped here, so EconomicCode follows
        /// ExclusiveSettlementFlag directly.
        /// </summary>
        public const string EconomicCode = "EconomicCode";
        public const string CountryCode = "CountryCode";
        public const string CorrespondentOccasionalFlag = "CorrespondentOccasionalFlag";
        public const string CorrespondentBranchCode = "CorrespondentBranchCode";
        public const string LinkNumber = "LinkNumber";
        public const string CmpPayeeAccount = "CmpPayeeAccount";
        public const string CmpBeneficiaryCode = "CmpBeneficiaryCode";
        public const string CmpPayeeCode = "CmpPayeeCode";
        public const string CmpPayeeAccountID = "CmpPayeeAccountID";
        public const string DisbursementAccountID = "DisbursementAccountID";
        public const string DebitAccountID = "DebitAccountID";

        /// <summary>
        /// These ten values are identical to the column names of the same members.
        /// </summary>
        public const string ZU_01 = "ZU_01";
        public const string ZU_02 = "ZU_02";
        public const string ZU_03 = "ZU_03";
        public const string ZU_04 = "ZU_04";
        public const string ZU_05 = "ZU_05";
        public const string ZU_06 = "ZU_06";
        public const string ZU_07 = "ZU_07";
        public const string ZU_08 = "ZU_08";
        public const string ZU_09 = "ZU_09";
        public const string ZU_10 = "ZU_10";

        /// <summary>
        /// The attribute is "Purpose", while the matching column is AIM.
        /// </summary>
        public const string Purpose = "Purpose";
    }
}
