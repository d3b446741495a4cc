/*
 * Holds the string keys that name the attributes of a domestic treasury template, one constant for
 * each template field. Most values repeat the constant's own name. The three free-text entries
 * instead carry the VARIOUS_LINE column names, the same strings that
 * DomesticTreasuryTemplateDBFields gives them. Unlike that class, it has no keys for the purpose
 * lines, the invoices, the ZU_ columns or the table name.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// Only constants are declared here, so callers read them through the type name; for example,
	/// DomesticTreasuryTemplateAttributes.Rate gives "Rate".
	/// </summary>
	public class DomesticTreasuryTemplateAttributes
	{
		public const string TemplateCode = "TemplateCode";
		public const string Description = "Description";
		public const string CurrencyCode = "CurrencyCode";
		public const string TransactionCode = "TransactionCode";
		public const string ApplicantCode = "ApplicantCode";
		public const string DebitAccount = "DebitAccount";
		public const string BudgetCode = "BudgetCode";
		public const string CountryCode = "CountryCode";
		public const string EconomicCode = "EconomicCode";
		/// <summary>
		/// The values for these three keys are the column names, not the constant names, so code
		/// looking up free-text attributes must use these exact strings.
		/// </summary>
		public const string FreeText1 = "VARIOUS_LINE1";
		public const string FreeText2 = "VARIOUS_LINE2";
		public const string FreeText3 = "VARIOUS_LINE3";
		public const string CompanyCode = "CompanyCode";
		public const string IssuingBranch = "IssuingBranch";
		public const string Rate = "Rate";
		public const string ValueDate = "ValueDate";
		public const string Purpose = "Purpose";
		public const string DisbursementFlag = "DisbursementFlag";
		public const string MethodOfPayment = "MethodOfPayment";
		public const string PayeeReminderFlag = "PayeeReminderFlag";
		public const string PayeeReminderMode = "PayeeReminderMode";
		public const string PayeeReminderNumber = "PayeeReminderNumber";
		public const string PayeeBankReminderFlag = "PayeeBankReminderFlag";
		public const string PayeeBankReminderMode = "PayeeBankReminderMode";
		public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
		public const string ContractSettlementFlag = "ContractSettlementFlag";
		public const string IntercompanyFlag = "IntercompanyFlag";
		public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag";
		public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";
		public const string LinkNumber = "LinkNumber";
		public const string CmpPayeeCode = "CmpPayeeCode";
		public const string CmpPayeeAccount = "CmpPayeeAccount";
		/// <summary>
		/// The id keys sit beside the DebitAccount and CmpPayeeAccount code keys, so each of these
		/// accounts has both a code key and an id key.
		/// </summary>
		public const string DebitAccountID = "DebitAccountID";
		public const string CmpPayeeAccountID = "CmpPayeeAccountID";
		public const string PriorityFlag = "PriorityFlag";
		public const string RTGSFlag = "RTGSFlag";
	}
}
