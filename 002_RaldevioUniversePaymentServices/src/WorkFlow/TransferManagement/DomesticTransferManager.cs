/*
 * Loads and edits domestic and SEPA payment records from the PAYMENT table, limiting both the
 * first dataset fill and every later load to non-cash rows of those two transaction categories.
 * The nested accessor reads transfer-specific values from the current row of the
 * PAYMENT_DOMESTIC_TRANSFER child table, converting each raw column through Database helpers and
 * turning suffix ids into text through CompanySuffixManager. New instances start as Domestic.
 * Delete and save share the isDeleteInstance flag: DoDeleteInstance raises it around the base
 * delete, and DoSaveInstanceChangesToDataSet checks it so that AddSetupInfo is not called for SEPA
 * transfers saved while a delete runs.
 */
using System;
using System.Data;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	/// <summary>Gestor de Transferncias Domsticas.</summary>
	public class DomesticTransferManager: 
	PaymentEntityManager<DomesticTransfer, dsDomesticTransfers, 
	DomesticTransferFilter, DomesticTransferManager.DomesticTransferAccessor>
	{
		/// <summary>
		/// Set by DoDeleteInstance while a delete runs, so saves made during the delete skip
		/// AddSetupInfo for SEPA transfers.
		/// </summary>
		protected bool isDeleteInstance = false;

		protected override void DoLoad(DomesticTransferFilter filter, SortExpression sortExpr)
		{
			// With no filter given, an empty one is created so the category and cash conditions
			// below can still be added; the load then returns all non-cash Domestic and SEPA
			// payments.
			if (filter == null) { filter = new DomesticTransferFilter(); }
			// The expressions are added to the caller's own filter object, on top of any
			// conditions it already holds.
			filter.AddExpression(filter.TransactionCategoryFilter.In((int)TransactionCategories.Domestic, (int)TransactionCategories.SEPA));
			// Excludes cash payments, matching the CASH_FLAG = 0 condition of the initial fill in
			// DoCreateAndFillDs.
			filter.AddExpression(filter.CashFlagFilter == false);
			base.DoLoad(filter, sortExpr);
		}

		protected override void DoCreateAndFillDs()
		{
			// The child-table mode is set before CreateAndFillDs runs, so the fill below is done
			// in this mode.
			m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.ChildAsTablePerChild;
			// The IN list is built from the integer values of the same two enum members that
			// DoLoad filters on, so the initial fill and later loads select the same categories.
			m_DSHlpr.CreateAndFillDs("PAYMENT",
				"PAYMENT","SELECT * FROM PAYMENT WHERE CASH_FLAG = 0 AND TYPE IN (" +(int)TransactionCategories.Domestic+","+(int)TransactionCategories.SEPA+")"
				);
		}

		public class DomesticTransferAccessor: PaymentEntityManager<DomesticTransfer, dsDomesticTransfers, DomesticTransferFilter, DomesticTransferManager.DomesticTransferAccessor>.PaymentEntityAccessor
		{
			/// <summary>
			/// Every getter below goes through this property, which looks up the current
			/// PAYMENT_DOMESTIC_TRANSFER row again on each call.
			/// </summary>
			protected DataRow CurrChildRow {
				get {
					return GetCurrChildRow("PAYMENT_DOMESTIC_TRANSFER");
				}
			}

			public string GetApplicantCodeDom() { return Database.GetStringValue(CurrChildRow["BENEFICIARY_CMP"]); }
			public string GetIssuingBranch() { return Database.GetStringValue(CurrChildRow["BRANCH_CODE"]); }
			public decimal GetRate() { return Database.GetDecimalValue(CurrChildRow["RATE"]); }
			public DateTime GetValueDateDom() { return Database.GetDateTimeValue(CurrChildRow["SELL_BY_DATE"]); }
			/// <summary>
			/// The Int16 column value is cast straight to the enum, so a stored number with no
			/// matching enum member still casts without an error.
			/// </summary>
			public PurposeType GetPurposeDom() { return (PurposeType)Database.GetInt16Value(CurrChildRow["AIM"]); }
			public DomesticAllocationOfCharges GetDisbursementFlag() { return (DomesticAllocationOfCharges)Database.GetInt16Value(CurrChildRow["CHARGE_FLAG"]); }
			public DomesticMethodOfPayment GetMethodOfPayment() { return (DomesticMethodOfPayment)Database.GetInt16Value(CurrChildRow["PAYMENT_MODE"]); }
			public string GetPurpose2() { return Database.GetStringValue(CurrChildRow["PURPOSE2"]); }
			public bool GetPayeeReminderFlag() { return Database.GetBooleanValue(CurrChildRow["PAID_WARN_FLAG"]); }
			public ReminderMode GetPayeeReminderMode() { return (ReminderMode)Database.GetInt16Value(CurrChildRow["PAID_WARN_MODE"]); }
			public string GetPayeeReminderNumber() { return Database.GetStringValue(CurrChildRow["PAID_WARN_CODE"]); }
			public bool GetPayeeBankReminderFlag() { return Database.GetBooleanValue(CurrChildRow["WARN_BANK_FLAG"]); }
			public ReminderMode GetPayeeBankReminderMode() { return (ReminderMode)Database.GetInt16Value(CurrChildRow["WARN_BANK_MODE"]); }
			public string GetPayeeBankReminderNumber() { return Database.GetStringValue(CurrChildRow["WARN_BANK_CODE"]); }
			public bool GetContractSettlementFlag() { return Database.GetBooleanValue(CurrChildRow["CONTRACT_PAY"]); }
			public bool GetIntercompanyFlag() { return Database.GetBooleanValue(CurrChildRow["INTRA_GROUP_PAY"]); }
			public bool GetBeneficiaryIDRequiredFlag() { return Database.GetBooleanValue(CurrChildRow["IDENT_FLAG"]); }
			public bool GetExclusiveSettlementFlag() { return Database.GetBooleanValue(CurrChildRow["PAY_EXC_FLAG"]); }
			/// <summary>
			/// A new StringLines7 is built on each call, with INVOICE1 to INVOICE7 filling Line1 to
			/// Line7 in order.
			/// </summary>
			public StringLines7 GetInvoices()
			{
				StringLines7 invs = new StringLines7();
				invs.Line1 = Database.GetStringValue(CurrChildRow["INVOICE1"]);
				invs.Line2 = Database.GetStringValue(CurrChildRow["INVOICE2"]);
				invs.Line3 = Database.GetStringValue(CurrChildRow["INVOICE3"]);
				invs.Line4 = Database.GetStringValue(CurrChildRow["INVOICE4"]);
				invs.Line5 = Database.GetStringValue(CurrChildRow["INVOICE5"]);
				invs.Line6 = Database.GetStringValue(CurrChildRow["INVOICE6"]);
				invs.Line7 = Database.GetStringValue(CurrChildRow["INVOICE7"]);
				return invs;
			}
			public bool GetPriorityFlag() { return Database.GetBooleanValue(CurrChildRow["PRIORITY"]); }
			public bool GetRTGSFlag() { return Database.GetBooleanValue(CurrChildRow["RTGS_FLAG"]); }
			public string GetFreeText3() { return Database.GetStringValue(CurrChildRow["VARIOUS_LINE3"]); }

			public bool GetTicketFlagDom() { return Database.GetBooleanValue(CurrChildRow["TICKET_FLAG"]); }
			public bool GetConfirmFlag() { return Database.GetBooleanValue(CurrChildRow["CONFIRM_FLAG"]); }
			public bool GetRemittanceFlag() { return Database.GetBooleanValue(CurrChildRow["DEPOSIT_FLAG"]); }

			public int GetTransferID() { return Database.GetInt32Value(CurrChildRow["DOMESTIC_TRANSFER_ID"]); }
			public short GetSiteNumberDom() { return Database.GetInt16Value(CurrChildRow["SITE_NUMBER"]); }
			public string GetTransactionNumberDom() { return Database.GetStringValue(CurrChildRow["PAYMENT_CODE"]); }
			public DateTime GetDueDate() { return Database.GetDateTimeValue(CurrChildRow["DUE_DATE"]); }
			public bool GetDirect() { return Database.GetBooleanValue(CurrChildRow["DIRECT_FLAG"]); }
			public string GetBeneficiaryReference() { return Database.GetStringValue(CurrChildRow["BENEF_REFER"]); }
			public bool GetFinacialOperation() { return Database.GetBooleanValue(CurrChildRow["FINOPER_FLAG"]); }
			public string GetNIF() { return Database.GetStringValue(CurrChildRow["NIF"]); }
			public string GetNOF() { return Database.GetStringValue(CurrChildRow["NOF"]); }
			public string GetISINCode() { return Database.GetStringValue(CurrChildRow["ISIN_CODE"]); }
			public string GetPayorSuffix()
			{
				// A CMP_SUFF id of zero or below skips the lookup, and the method returns null
				// both then and when CompanySuffixManager finds no instance.
				int id = Database.GetInt32Value(CurrChildRow["CMP_SUFF"]);
				var res = id > 0 ? CompanySuffixManager.Instance.GetInstance(id) : null;
				if (res != null)
					return res.Suffix;
				return null;
			}
			/// <summary>
			/// Same rule as GetPayorSuffix, but the id comes from the BENEFICIARY_SUFF column.
			/// </summary>
			public string GetApplicantSuffix()
			{
				int id = Database.GetInt32Value(CurrChildRow["BENEFICIARY_SUFF"]);
				var res = id > 0 ? CompanySuffixManager.Instance.GetInstance(id) : null;
				if (res != null)
					return res.Suffix;
				return null;
			}
		}

		protected override DomesticTransfer DoNewInstance()
		{
			DomesticTransfer nd = base.DoNewInstance();
			// The category is set after the base creates the instance, so every new transfer
			// starts as Domestic, and a SEPA transfer needs its category changed afterwards.
			nd.TransactionCategory = TransactionCategories.Domestic;
			return nd;
		}

		/// <summary>
		/// The flag that stops setup info being added is raised only for the duration of the
		/// base delete.
		/// </summary>
		protected override void DoDeleteInstance(int pkValue)
		{
			isDeleteInstance = true;
			try
			{
				base.DoDeleteInstance(pkValue);
			}
			finally
			{
				// Clearing the flag in finally means it is reset even when the base delete throws;
				// a flag left raised would make every later SEPA save skip AddSetupInfo.
				isDeleteInstance = false;
			}
		}

		/// <summary>
		/// Setup info is written only for SEPA transfers with Status above zero, and only while no
		/// delete is in progress on this manager.
		/// </summary>
		protected override void DoSaveInstanceChangesToDataSet(DomesticTransfer instance)
		{
			// The base writes the instance into the dataset first, and the setup info is added to
			// the PAYMENT table after that.
			base.DoSaveInstanceChangesToDataSet(instance);
			// For example, a SEPA transfer with Status 0, or any Domestic transfer, is saved with
			// no setup info.
			if (instance != null && instance.IsSEPA && !isDeleteInstance && instance.Status > 0)
			{
				AddSetupInfo(instance, "PAYMENT");
			}
		}
	}
}
