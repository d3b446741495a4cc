/*
 * Loads and reads domestic transfers. The manager fills its dataset from the PAYMENT table,
 * restricted to the DomesticTransfer category, and gives each new entity that category, as the
 * plain payment order manager does. The nested accessor exposes the domestic-specific columns.
 * Each getter takes the child row returned by GetCurrChildRow for the "DOMESTIC_TRANSFER" key and
 * converts one column through a Database helper, casting stored Int16 codes to enums. Every getter
 * goes through CurrChildRow, so all of them read whatever child row belongs to the record the base
 * accessor treats as current.
 */
using System;
using System.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Technical;
using Raldevio.Universe.Kernel.Transactions;
using Raldevio.Universe.Kernel.Data.DataSetOptions;

using Raldevio.Universe.Payment;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Setup.Services.CashFlowModel;

using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	public class DomesticTransferManager : PaymentEntityManager<DomesticTransfer, dsDomesticTransfers, DomesticTransferFilter, DomesticTransferManager.DomesticTransferAccessor>
	{
		/// <summary>
		/// Returns a read-only accessor object which encapsulates the current row of the current dataset
		/// </summary>
        public class DomesticTransferAccessor : PaymentEntityAccessor
        {
			/// <summary>
			/// The key passed is the literal "DOMESTIC_TRANSFER", the same text as
			/// PaymentTables.DomesticTransfer. The property calls GetCurrChildRow anew on each
			/// access and keeps nothing itself.
			/// </summary>
			protected DataRow CurrChildRow
			{
				get
				{
                    return GetCurrChildRow("DOMESTIC_TRANSFER");
				}
			}

            /// <summary>
            /// Reads BENEFICIARY_CMP from the child row. PaymentOrderFields.ApplicantCode names a
            /// column with the same text on the PAYMENT table.
            /// </summary>
            public string GetApplicantCodeExt()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.ApplicantCode]);
            }

            public string GetIssuingBranch()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.IssuingBranch]);
            }

            public string GetApplicantSuffix()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.ApplicantSuffix]);
            }

            public string GetCompanySuffix()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.CompanySuffix]);
            }

            /// <summary>
            /// Rate comes back as a decimal through GetDecimalValue, so this getter adds no
            /// floating-point rounding.
            /// </summary>
            public decimal GetRate()
            {
                return Database.GetDecimalValue(CurrChildRow[DomesticTransferFields.Rate]);
            }

            /// <summary>
            /// Reads SELL_BY_DATE from the child row. PaymentOrderFields.ValueDate names a column
            /// with the same text on the parent table.
            /// </summary>
            public DateTime GetValueDateExt()
            {
                return Database.GetDateTimeValue(CurrChildRow[DomesticTransferFields.ValueDate]);
            }

            /// <summary>
            /// The stored Int16 is cast straight to PurposeType. C# allows any numeric value in an
            /// enum cast, so a code with no matching member comes back as an undefined enum value
            /// rather than raising an error.
            /// </summary>
            public PurposeType GetPurposeExt()
            {
                return (PurposeType)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.Purpose]);
            }

            /// <summary>
            /// Uses the same Int16-to-enum cast as GetPurposeExt, here reading CHARGE_FLAG into
            /// DomesticAllocationOfCharges.
            /// </summary>
            public DomesticAllocationOfCharges GetDisbursementFlag()
            {
                return (DomesticAllocationOfCharges)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.DisbursementFlag]);
            }

            /// <summary>
            /// Reads PAYMENT_MODE as an Int16 and casts it to DomesticMethodOfPayment. Out-of-range
            /// codes behave as in GetPurposeExt.
            /// </summary>
            public DomesticMethodOfPayment GetMethodOfPayment()
            {
                return (DomesticMethodOfPayment)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.MethodOfPayment]);
            }

            public string GetPurpose2()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Purpose2]);
            }

            /// <summary>
            /// The payee reminder is stored as three columns (flag, mode and number), read by this
            /// getter and the next two. The payee bank reminder below follows the same pattern with
            /// the WARN_BANK columns.
            /// </summary>
            public bool GetPayeeReminderFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.PayeeReminderFlag]);
            }

            /// <summary>
            /// ReminderMode is the enum type also used by GetPayeeBankReminderMode, so both
            /// reminder modes share one set of codes.
            /// </summary>
            public ReminderMode GetPayeeReminderMode()
            {
                return (ReminderMode)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.PayeeReminderMode]);
            }

            public string GetPayeeReminderNumber()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.PayeeReminderNumber]);
            }

            public bool GetPayeeBankReminderFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.PayeeBankReminderFlag]);
            }

            public ReminderMode GetPayeeBankReminderMode()
            {
                return (ReminderMode)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.PayeeBankReminderMode]);
            }

            public string GetPayeeBankReminderNumber()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.PayeeBankReminderNumber]);
            }

            /// <summary>
            /// This getter and the next three read four boolean columns in turn: CONTRACT_PAY,
            /// INTRA_GROUP_PAY, IDENT_FLAG and PAY_EXC_FLAG.
            /// </summary>
            public bool GetContractSettlementFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.ContractSettlementFlag]);
            }

            public bool GetIntercompanyFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.IntercompanyFlag]);
            }

            public bool GetBeneficiaryIDRequiredFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.BeneficiaryIDRequiredFlag]);
            }

            public bool GetExclusiveSettlementFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.ExclusiveSettlementFlag]);
            }

            /// <summary>
            /// Invoice references are spread over seven separate columns, INVOICE1 to INVOICE7,
            /// with one getter each. Adding an eighth needs both a new constant in
            /// DomesticTransferFields and a new getter.
            /// </summary>
            public string GetInvoice1()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice1]);
            }

            public string GetInvoice2()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice2]);
            }

            public string GetInvoice3()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice3]);
            }

            public string GetInvoice4()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice4]);
            }

            public string GetInvoice5()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice5]);
            }

            public string GetInvoice6()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice6]);
            }

            public string GetInvoice7()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.Invoice7]);
            }

            /// <summary>
            /// Reads PRIORITY here and RTGS_FLAG in the next getter, both as booleans.
            /// </summary>
            public bool GetPriorityFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.PriorityFlag]);
            }

            public bool GetRTGSFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.RTGSFlag]);
            }

            /// <summary>
            /// Only the third free-text line is read from the child row. FreeText1 and FreeText2
            /// are PAYMENT columns listed in PaymentOrderFields.
            /// </summary>
            public string GetFreeText3()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.FreeText3]);
            }

            /// <summary>
            /// TICKET_FLAG has the same text as PaymentOrderFields.TicketFlag, but here it is read
            /// from the child row.
            /// </summary>
            public bool GetTicketFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.TicketFlag]);
            }

            public bool GetConfirmFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.ConfirmFlag]);
            }

            public bool GetRemittanceFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.RemittanceFlag]);
            }

            /// <summary>
            /// Reads the child row's database key as Int32. SITE_NUMBER, in the next getter, is
            /// read as Int16.
            /// </summary>
            public int GetDomesticTransferID()
            {
                return Database.GetInt32Value(CurrChildRow[DomesticTransferFields.DomesticTransferID]);
            }

            public short GetSiteNumber()
            {
                return Database.GetInt16Value(CurrChildRow[DomesticTransferFields.SiteNumber]);
            }

            /// <summary>
            /// Reads PAYMENT_CODE, the same column text as PaymentOrderFields.TransactionNumber.
            /// </summary>
            public string GetTransactionNumberExt()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.TransactionNumber]);
            }

            public DateTime GetDueDate()
            {
                return Database.GetDateTimeValue(CurrChildRow[DomesticTransferFields.DueDate]);
            }
            /// <summary>
            /// The getter name ends in Flag, but the constant is DomesticTransferFields.Direct,
            /// whose column text is DIRECT_FLAG.
            /// </summary>
            public bool GetDirectFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.Direct]);
            }

            public string GetBenefRef()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.BenefRef]);
            }

            /// <summary>
            /// FINOPER_FLAG is stored as an Int16 and cast to ReasonForGoodsPurchaseType. It is not
            /// read as a boolean, despite the column name.
            /// </summary>
            public ReasonForGoodsPurchaseType GetGoodsPurchase()
            {
                return (ReasonForGoodsPurchaseType)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.GoodsPurchase]);
            }

            /// <summary>
            /// NIF, and NOF in the next getter, are read as booleans.
            /// </summary>
            public bool GetNIF()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.NIF]);
            }

            public bool GetNOF()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.NOF]);
            }

            /// <summary>
            /// ISIN_CODE is returned as a plain string with no format check in this getter.
            /// </summary>
            public string GetISINCode()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.ISINCode]);
            }
        }

		/// <summary>
		/// The category is set after the base creates the instance, so new entities carry the same
		/// category value that DoCreateAndFillDs filters on.
		/// </summary>
		protected override DomesticTransfer DoNewInstance()
		{
            DomesticTransfer newitem = base.DoNewInstance();
            newitem.TransactionCategory = TransactionCategories.DomesticTransfer;

			return newitem;
		}

		/// <summary>
		/// OneQuery mode is set before the fill, and only the PAYMENT table name is passed. The SQL
		/// selects PAYMENT rows whose TYPE column equals the integer value of
		/// TransactionCategories.DomesticTransfer.
		/// </summary>
		protected override void DoCreateAndFillDs()
		{
			m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.OneQuery;
            string strReq = string.Format("SELECT * FROM {0} WHERE {1} = {2}", PaymentTables.PaymentOrder, PaymentOrderFields.TransactionCategory, (int)TransactionCategories.DomesticTransfer);
			m_DSHlpr.CreateAndFillDs(PaymentTables.PaymentOrder, PaymentTables.PaymentOrder, strReq);
		}

	}

}
