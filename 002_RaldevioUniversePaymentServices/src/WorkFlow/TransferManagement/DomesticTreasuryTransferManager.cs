/*
 * Manages domestic cash transfers stored as PAYMENT rows of the CashDomestic category. A new
 * instance is stamped with that category, and the dataset is filled only with PAYMENT rows whose
 * TYPE matches it, so the entities created and the entities loaded agree. The nested accessor
 * reads transfer-specific values from the current PAYMENT_CASH_TRANSFER child row. Each getter
 * fetches that row and converts one column through a Database helper. Enum getters read an Int16
 * and cast it.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.PaymentElements.DataSets;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    using DataSets = Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
    using System.Data;
    using Raldevio.Universe.Kernel.Data;
    using Raldevio.Universe.Core.DbInteraction.Filters;
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Setup.Services.CashFlowModel;


    public class DomesticTreasuryTransferManager : PaymentEntityManager<DomesticTreasuryTransfer, Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsDomesticTreasuryTransfers, DomesticTreasuryTransferFilter, DomesticTreasuryTransferManager.DomesticTreasuryTransferAccessor>
    {
        /// <summary>
        /// Sets the category so that a new transfer has the same TYPE value that the fill query in
        /// DoCreateAndFillDs selects.
        /// </summary>
        protected override DomesticTreasuryTransfer DoNewInstance()
        {
            DomesticTreasuryTransfer Result = base.DoNewInstance();
            Result.TransactionCategory = TransactionCategories.CashDomestic;
            return Result;
        }

        protected override void DoCreateAndFillDs()
        {
            // The mode must be set before CreateAndFillDs, because the fill that follows runs
            // under it.
            m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.AsFirstClass;
            // The enum is cast to int and appended to the SQL text, so the WHERE clause compares
            // TYPE with that number rather than with the enum name.
            m_DSHlpr.CreateAndFillDs("PAYMENT", "PAYMENT", "SELECT * FROM PAYMENT WHERE TYPE = " + ((int)TransactionCategories.CashDomestic));

        }

        #region Accessor

		/// <summary>
		/// Every getter reads the child row as it is at the time of the call, so the values follow
		/// whichever payment is current.
		/// </summary>
		public class DomesticTreasuryTransferAccessor : PaymentEntityAccessor
        {
            /// <summary>
            /// Looked up again on every access rather than cached, so a getter always reads the
            /// current child row.
            /// </summary>
            protected DataRow CurrChildRow
            {
                get { return GetCurrChildRow("PAYMENT_CASH_TRANSFER"); }
            }

            public string GetApplicantCodeDom()
            {
                // This reads BENEFICIARY_CMP, even though the method name mentions the applicant.
                return Database.GetStringValue(CurrChildRow["BENEFICIARY_CMP"]);
            }

            public string GetIssuingBranch()
            {
                return Database.GetStringValue(CurrChildRow["BRANCH_CODE"]);
            }

            public decimal GetRate()
            {
                return Database.GetDecimalValue(CurrChildRow["RATE"]);
            }

            public System.DateTime GetValueDateDom()
            {
                return Database.GetDateTimeValue(CurrChildRow["SELL_BY_DATE"]);
            }

            public PurposeType GetPurposeDom()
            {
                // A cast from short to an enum does not check the value, so a stored number with
                // no matching member comes back as an unnamed enum value.
                return (PurposeType)Database.GetInt16Value(CurrChildRow["AIM"]);
            }

            public DomesticAllocationOfCharges GetDisbursementFlag()
            {
                // Reads CHARGE_FLAG as a short and casts it to DomesticAllocationOfCharges, not to
                // a bool.
                return (DomesticAllocationOfCharges)Database.GetInt16Value(CurrChildRow["CHARGE_FLAG"]);
            }

            public DomesticMethodOfPayment GetMethodOfPayment()
            {
                return (DomesticMethodOfPayment)Database.GetInt16Value(CurrChildRow["PAYMENT_MODE"]);
            }

            public bool GetPayeeReminderFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["PAID_WARN_FLAG"]);
            }

            public ReminderMode GetPayeeReminderMode()
            {
                return (ReminderMode)Database.GetInt16Value(CurrChildRow["PAID_WARN_MODE"]);
            }

            public string GetPayeeReminderNumber()
            {
                return Database.GetStringValue(CurrChildRow["PAID_WARN_CODE"]);
            }

            public bool GetPayeeBankReminderFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["WARN_BANK_FLAG"]);
            }

            public ReminderMode GetPayeeBankReminderMode()
            {
                return (ReminderMode)Database.GetInt16Value(CurrChildRow["WARN_BANK_MODE"]);
            }

            public string GetPayeeBankReminderNumber()
            {
                return Database.GetStringValue(CurrChildRow["WARN_BANK_CODE"]);
            }

            public bool GetContractSettlementFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["CONTRACT_PAY"]);
            }

            public bool GetIntercompanyFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["INTRA_GROUP_PAY"]);
            }

            public bool GetBeneficiaryIDRequiredFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["IDENT_FLAG"]);
            }

            public bool GetExclusiveSettlementFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["PAY_EXC_FLAG"]);
            }

            /// <summary>
            /// Copies INVOICE1 through INVOICE7 in order into Line1 through Line7 of a new
            /// StringLines7 on each call.
            /// </summary>
            public StringLines7 GetInvoices()
            {
                StringLines7 Result = new StringLines7();

                Result.Line1 = Database.GetStringValue(CurrChildRow["INVOICE1"]);
                Result.Line2 = Database.GetStringValue(CurrChildRow["INVOICE2"]);
                Result.Line3 = Database.GetStringValue(CurrChildRow["INVOICE3"]);
                Result.Line4 = Database.GetStringValue(CurrChildRow["INVOICE4"]);
                Result.Line5 = Database.GetStringValue(CurrChildRow["INVOICE5"]);
                Result.Line6 = Database.GetStringValue(CurrChildRow["INVOICE6"]);
                Result.Line7 = Database.GetStringValue(CurrChildRow["INVOICE7"]);

                return Result;
            }

            public bool GetPriorityFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["PRIORITY"]);
            }

            public bool GetRTGSFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["RTGS_FLAG"]);
            }

            public string GetFreeText3()
            {
                return Database.GetStringValue(CurrChildRow["VARIOUS_LINE3"]);
            }

            public bool GetTicketFlagDom()
            {
                return Database.GetBooleanValue(CurrChildRow["TICKET_FLAG"]);
            }

            public bool GetConfirmFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["CONFIRM_FLAG"]);
            }

            public bool GetRemittanceFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["DEPOSIT_FLAG"]);
            }

            /// <summary>
            /// CASH_TRANSFER_ID is read from the child row, not from the PAYMENT parent.
            /// </summary>
            public int GetTransferID()
            {
                return Database.GetInt32Value(CurrChildRow["CASH_TRANSFER_ID"]);
            }

            public short GetSiteNumberDom()
            {
                return Database.GetInt16Value(CurrChildRow["SITE_NUMBER"]);
            }

            /// <summary>
            /// PAYMENT_CODE is also taken from the child row and returned as a string.
            /// </summary>
            public string GetTransactionNumberDom()
            {
                return Database.GetStringValue(CurrChildRow["PAYMENT_CODE"]);
            }
        }

        #endregion
    }
}
