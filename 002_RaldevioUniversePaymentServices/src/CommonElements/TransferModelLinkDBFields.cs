/*
 * Gathers fixed names for the transfer model link table: the table name, its column names and SQL
 * text templates. A parallel class holds property names for the same seven fields.
 */
using Raldevio.Universe.Kernel.Data;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
	public class TransferModelLinkDBFields
	{
		public const string TableName               = "PAY_TRN_MODEL_LINK";
		public const string ID                      = "TM_LINK_ID";
		public const string TransactionType         = "TRANSACTION_TYPE";
		public const string TransactionCode         = "TRANSACTION_CODE";
		public const string CompanyCode             = "CMP_CODE";
		public const string AccountCode             = "ACC_CODE";
		public const string BranchCode              = "BRANCH_CODE";
		/// <summary>
		/// TemplateCode maps to the MODEL_CODE column, which the SQL templates below also select.
		/// </summary>
		public const string TemplateCode            = "MODEL_CODE";

		/// <summary>
		/// Each {0} placeholder takes a table name, for example through string.Format.
		/// sql_selectDescrWhere starts with a space so it can be appended after other SQL text.
		/// </summary>
		public const string sql_selectCodeDescr     = "SELECT MODEL_CODE, DESCRIPTION FROM {0}";
		public const string sql_selectDescr         = "SELECT DESCRIPTION FROM {0}";
		public const string sql_selectDescrWhere    = " MODEL_CODE = &@ModelCode LIKE {0}.MODEL_CODE@&";

	}

	public class TransferModelLinkAttributes
	{
		public const string ID                  = "ID";
		public const string TransactionType     = "TransactionType";
		public const string TransactionCode     = "TransactionCode";
		public const string CompanyCode         = "CompanyCode";
		public const string AccountCode         = "AccountCode";
		public const string BranchCode          = "BranchCode";
		public const string TemplateCode        = "TemplateCode";

	}
}
