/*
 * Defines a filter on the MODEL_CODE column of the CASH_MODEL table and a template manager whose
 * nested accessor reads template fields from the current data row. The manager is the generic
 * BaseEntityManagerUdf, closed over the template entity, its typed data set, a string key, this
 * filter and this accessor. The filter exposes its template code expression as the primary-key
 * filter. Each accessor getter reads one named column of CurrRow and converts it with a Database
 * helper to string, decimal, DateTime, short, bool or nullable int, so CurrRow must point at a row
 * before any getter is called.
 */
using System;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Setup.Services.Parties;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>
	/// Filter whose only expression is the template code, a string field on CASH_MODEL.MODEL_CODE.
	/// </summary>
	public class DomesticTreasuryTemplateFilter: BaseFilter
	{
		/// <summary>
		/// Built once in the constructor and readonly, so PK_Filter returns the same expression
		/// instance every time.
		/// </summary>
		public readonly FieldExpression TemplateCodeFilter;

		public DomesticTreasuryTemplateFilter(): base()
		{
			TemplateCodeFilter = this.CreateTemplateCodeFilter("TemplateCodeFilter");
		}

		private Raldevio.Universe.Core.DbInteraction.Filters.FieldExpression CreateTemplateCodeFilter(string exprName)
		{
			// Declares the column as a string, so values compared through this expression are
			// handled as strings, matching the manager's string key type.
			return base.CreateFieldExpression(TypeDescriptor.String, "CASH_MODEL", "MODEL_CODE", exprName);
		}

		/// <summary>
		/// Returns the template code expression as the key filter; it reads the same MODEL_CODE
		/// column that GetTemplateCode reads.
		/// </summary>
		public override Raldevio.Universe.Core.DbInteraction.Filters.Expression PK_Filter
		{
			get { return TemplateCodeFilter; }
		}
	}

	/// <summary>
	/// The five type arguments tie the template entity, its data set, a string key, the filter
	/// above and the nested accessor into the shared manager logic; the constructor adds nothing
	/// beyond the base.
	/// </summary>
	public class DomesticTreasuryTemplateManager: BaseEntityManagerUdf<DomesticTreasuryTemplate, dsDomesticTreasuryTemplates, string, DomesticTreasuryTemplateFilter, DomesticTreasuryTemplateManager.DomesticTreasuryTemplateAccessor>
	{
		public DomesticTreasuryTemplateManager(): base()
		{ }

		/// <summary>
		/// Every getter reads the row currently held in CurrRow, so the results change whenever the
		/// base moves that row.
		/// </summary>
		public class DomesticTreasuryTemplateAccessor : Accessor
		{
			public string GetTemplateCode()
			{
				return Database.GetStringValue(this.CurrRow["MODEL_CODE"]);
			}

			public string GetDescription()
			{
				return Database.GetStringValue(this.CurrRow["DESCRIPTION"]);
			}

			public string GetCurrencyCode()
			{
				return Database.GetStringValue(this.CurrRow["CUR_CODE"]);
			}

			public string GetTransactionCode()
			{
				return Database.GetStringValue(this.CurrRow["TRANSACTION_CODE"]);
			}

			public string GetApplicantCode()
			{
				// The applicant code comes from the BENEFICIARY_CMP column, the same column that
				// PaymentInternalBaseEntity.ApplicantCode is bound to.
				return Database.GetStringValue(this.CurrRow["BENEFICIARY_CMP"]);
			}

			public string GetDebitAccount()
			{
				return Database.GetStringValue(this.CurrRow["ACC_CODE"]);
			}

			public string GetBudgetCode()
			{
				return Database.GetStringValue(this.CurrRow["BUDGET_CODE"]);
			}

			public string GetReason1()
			{
				return Database.GetStringValue(this.CurrRow["PURPOSE_LINE1"]);
			}

			public string GetReason2()
			{
				return Database.GetStringValue(this.CurrRow["PURPOSE_LINE2"]);
			}

			public string GetReason3()
			{
				return Database.GetStringValue(this.CurrRow["PURPOSE_LINE3"]);
			}

			public string GetReason4()
			{
				return Database.GetStringValue(this.CurrRow["PURPOSE_LINE4"]);
			}

			public string GetCountryCode()
			{
				return Database.GetStringValue(this.CurrRow["COUNTRY_CODE"]);
			}

			public string GetEconomicCode()
			{
				return Database.GetStringValue(this.CurrRow["ECO_CODE"]);
			}

			public string GetFreeText1()
			{
				return Database.GetStringValue(this.CurrRow["VARIOUS_LINE1"]);
			}

			public string GetFreeText2()
			{
				return Database.GetStringValue(this.CurrRow["VARIOUS_LINE2"]);
			}

			public string GetFreeText3()
			{
				return Database.GetStringValue(this.CurrRow["VARIOUS_LINE3"]);
			}

			public string GetCompanyCode()
			{
				return Database.GetStringValue(this.CurrRow["CMP_CODE"]);
			}

			public string GetIssuingBranch()
			{
				return Database.GetStringValue(this.CurrRow["BRANCH_CODE"]);
			}

			public string GetPurpose()
			{
				return Database.GetStringValue(this.CurrRow["AIM"]);
			}

			public decimal GetRate()
			{
				// RATE is the only column read as a decimal.
				return Database.GetDecimalValue(this.CurrRow["RATE"]);
			}

			public DateTime GetValueDate()
			{
				// The value date is taken from the SELL_BY_DATE column.
				return Database.GetDateTimeValue(this.CurrRow["SELL_BY_DATE"]);
			}

			public short GetDisbursementFlag()
			{
				// The disbursement flag is read from CHARGE_FLAG as a short, not a bool, so it can
				// hold more than two values.
				return Database.GetInt16Value(this.CurrRow["CHARGE_FLAG"]);
			}

			public short GetMethodOfPayment()
			{
				return Database.GetInt16Value(this.CurrRow["PAYMENT_MODE"]);
			}

			public bool GetPayeeReminderFlag()
			{
				// The reminder settings come in sets of three, a bool flag, a short mode and a
				// string number, for the payee here and for the payee bank below.
				return Database.GetBooleanValue(this.CurrRow["PAID_WARN"]);
			}

			public short GetPayeeReminderMode()
			{
				return Database.GetInt16Value(this.CurrRow["PAID_WARN_MODE"]);
			}

			public string GetPayeeReminderNumber()
			{
				return Database.GetStringValue(this.CurrRow["PAID_WARN_CODE"]);
			}

			public bool GetPayeeBankReminderFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["WARN_BANK_FLAG"]);
			}

			public short GetPayeeBankReminderMode()
			{
				return Database.GetInt16Value(this.CurrRow["WARN_BANK_MODE"]);
			}

			public string GetPayeeBankReminderNumber()
			{
				return Database.GetStringValue(this.CurrRow["WARN_BANK_CODE"]);
			}

			public bool GetContractSettlementFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["CONTRACT_PAY"]);
			}

			public bool GetIntercompanyFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["INTRA_GROUP_PAY"]);
			}

			public bool GetBeneficiaryIDRequiredFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["IDENT_NEEDED_FLAG"]);
			}

			public bool GetExclusiveSettlementFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["PAYMENT_EXC_FLAG"]);
			}

			public string GetInvoice1()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE1"]);
			}

			public string GetInvoice2()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE2"]);
			}

			public string GetInvoice3()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE3"]);
			}

			public string GetInvoice4()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE4"]);
			}

			public string GetInvoice5()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE5"]);
			}

			public string GetInvoice6()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE6"]);
			}

			public string GetInvoice7()
			{
				return Database.GetStringValue(this.CurrRow["INVOICE7"]);
			}

			public string GetLinkNumber()
			{
				return Database.GetStringValue(this.CurrRow["LINK_NUMBER"]);
			}

			/// <summary>
			/// The company payee code and account come from CASH_CMP and CASH_ACC, the columns
			/// PaymentInternalBaseEntity binds to CmpPayeeCode and its payee account.
			/// </summary>
			public string GetCmpPayeeCode()
			{
				return Database.GetStringValue(this.CurrRow["CASH_CMP"]);
			}

			public string GetCmpPayeeAccount()
			{
				return Database.GetStringValue(this.CurrRow["CASH_ACC"]);
			}

			public int? GetDebitAccountID()
			{
				// The two account ID getters are the only ones that return a nullable int, so an
				// empty ID column can come back as null rather than as a number.
				return Database.GetInt32ValueNullable(this.CurrRow["R_ACCOUNT_ID"]);
			}

			public int? GetCmpPayeeAccountID()
			{
				return Database.GetInt32ValueNullable(this.CurrRow["R_CASH_ACCOUNT_ID"]);
			}

			public bool GetPriorityFlag()
			{
				return Database.GetBooleanValue(this.CurrRow["PRIORITY"]);
			}

			public bool GetRTGSBool()
			{
				return Database.GetBooleanValue(this.CurrRow["RTGS_FLAG"]);
			}

		}
	}
}
