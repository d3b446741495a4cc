/*
 * Maps the fields of a domestic treasury template to the column names of the CASH_MODEL table,
 * which TableName holds. Each key in DomesticTreasuryTemplateAttributes has a constant of the same
 * name here, so a field can be matched across both classes by constant name; for example, Rate
 * links the attribute key "Rate" to the column RATE. Only TableName, the four Reason constants,
 * the seven Invoice constants and ZU_01 to ZU_10 have no attribute counterpart.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	public class DomesticTreasuryTemplateDBFields
	{
		public const string TemplateCode = "MODEL_CODE";
		public const string Description = "DESCRIPTION";
		/// <summary>
		/// TableName is the only constant here that names a table rather than a column.
		/// </summary>
		public const string TableName = "CASH_MODEL";
		public const string CurrencyCode = "CUR_CODE";
		public const string TransactionCode = "TRANSACTION_CODE";
		/// <summary>
		/// BENEFICIARY_CMP is also the column that the transfer accessor's GetApplicantCodeDom
		/// reads, as are BRANCH_CODE, RATE, SELL_BY_DATE, AIM, CHARGE_FLAG and PAYMENT_MODE below
		/// for their matching getters.
		/// </summary>
		public const string ApplicantCode = "BENEFICIARY_CMP";
		public const string DebitAccount = "ACC_CODE";
		public const string BudgetCode = "BUDGET_CODE";
		/// <summary>
		/// The four purpose-line columns have no key in DomesticTreasuryTemplateAttributes.
		/// </summary>
		public const string Reason1 = "PURPOSE_LINE1";
		public const string Reason2 = "PURPOSE_LINE2";
		public const string Reason3 = "PURPOSE_LINE3";
		public const string Reason4 = "PURPOSE_LINE4";
		public const string CountryCode = "COUNTRY_CODE";
		public const string EconomicCode = "ECO_CODE";
		public const string FreeText1 = "VARIOUS_LINE1";
		public const string FreeText2 = "VARIOUS_LINE2";
		public const string FreeText3 = "VARIOUS_LINE3";
		public const string CompanyCode = "CMP_CODE";
		public const string IssuingBranch = "BRANCH_CODE";
		public const string Rate = "RATE";
		public const string ValueDate = "SELL_BY_DATE";
		public const string Purpose = "AIM";
		public const string DisbursementFlag = "CHARGE_FLAG";
		public const string MethodOfPayment = "PAYMENT_MODE";
		public const string PayeeReminderFlag = "PAID_WARN";
		public const string PayeeReminderMode = "PAID_WARN_MODE";
		public const string PayeeReminderNumber = "PAID_WARN_CODE";
		public const string PayeeBankReminderFlag = "WARN_BANK_FLAG";
		public const string PayeeBankReminderMode = "WARN_BANK_MODE";
		public const string PayeeBankReminderNumber = "WARN_BANK_CODE";
		public const string ContractSettlementFlag = "CONTRACT_PAY";
		public const string IntercompanyFlag = "INTRA_GROUP_PAY";
		public const string BeneficiaryIDRequiredFlag = "IDENT_NEEDED_FLAG";
		public const string ExclusiveSettlementFlag = "PAYMENT_EXC_FLAG";
		/// <summary>
		/// These are the same INVOICE1 to INVOICE7 column names that the transfer accessor's
		/// GetInvoices reads into a StringLines7.
		/// </summary>
		public const string Invoice1 = "INVOICE1";
		public const string Invoice2 = "INVOICE2";
		public const string Invoice3 = "INVOICE3";
		public const string Invoice4 = "INVOICE4";
		public const string Invoice5 = "INVOICE5";
		public const string Invoice6 = "INVOICE6";
		public const string Invoice7 = "INVOICE7";
		public const string LinkNumber = "LINK_NUMBER";
		public const string CmpPayeeCode = "CASH_CMP";
		public const string CmpPayeeAccount = "CASH_ACC";
		public const string DebitAccountID = "R_ACCOUNT_ID";
		public const string CmpPayeeAccountID = "R_CASH_ACCOUNT_ID";
		public const string PriorityFlag = "PRIORITY";
		public const string RTGSFlag = "RTGS_FLAG";
		/// <summary>
		/// Each ZU_ constant holds its own name as its value, and none of them has a key in
		/// DomesticTreasuryTemplateAttributes.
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
	}
}
