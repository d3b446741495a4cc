/*
 * Loads and reads intra-group treasury transfers the same way the domestic manager does. It reads
 * PAYMENT rows filtered on the InternationalTreasuryTransfer category, stamps that category on new
 * entities, and uses a nested accessor whose getters each read one column of the current child
 * row. The child row is requested with the key "PAYMENT_INTRAGRP_TRANSFER", the same text as
 * PaymentRelations.PaymentInternationalTreasury. Column names come from three sources:
 * DomesticTransferFields, PaymentOrderFields and string literals. A DataRow indexer throws
 * ArgumentException for an unknown column name, so the child table must carry columns under all of
 * those names.
 */
using System;
using System.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;

using Raldevio.Universe.Payment;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Setup.Services.CashFlowModel;

using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// A serie payment - intra-Group
    /// </summary>
    public class InternationalTreasuryTransferManager : PaymentEntityManager<InternationalTreasuryTransfer, dsInternationalTreasuryTransfers, InternationalTreasuryTransferFilter, InternationalTreasuryTransferManager.InternationalTreasuryTransferAccessor>
    {
        #region InternationalTreasuryTransferAccessor cass

        public class InternationalTreasuryTransferAccessor : PaymentEntityAccessor
        {
			/// <summary>
			/// Calls GetCurrChildRow on every access, and no row is kept in the accessor between
			/// getter calls.
			/// </summary>
			protected DataRow CurrChildRow
			{
				get
				{
                    return GetCurrChildRow("PAYMENT_INTRAGRP_TRANSFER");
				}
			}

            /// <summary>
            /// Reuses DomesticTransferFields.ApplicantCode, so the column read is BENEFICIARY_CMP,
            /// just as in the domestic accessor.
            /// </summary>
            public string GetApplicantCodeInt()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.ApplicantCode]);
            }

            public string GetIssuingBranch()
            {
                return Database.GetStringValue(CurrChildRow[DomesticTransferFields.IssuingBranch]);
            }

            /// <summary>
            /// Reads BEN_CASH_CMP through PaymentOrderFields.CmpBeneficiaryCode, but takes it from
            /// the child row rather than the PAYMENT row.
            /// </summary>
            public string GetCmpBeneficiaryCodeInt()
            {
                return Database.GetStringValue(CurrChildRow[PaymentOrderFields.CmpBeneficiaryCode]);
            }

            /// <summary>
            /// OCC_BRANCH here and CORRESPONDENT in the next getter are literal column names, not
            /// constants, so a rename has to be made in these strings.
            /// </summary>
            public string GetCorrespondentBranchCode()
            {
                return Database.GetStringValue(CurrChildRow["OCC_BRANCH"]);
            }

            public string GetCorrespondentBICCode()
            {
                return Database.GetStringValue(CurrChildRow["CORRESPONDENT"]);
            }

            public decimal GetRate()
            {
                return Database.GetDecimalValue(CurrChildRow[DomesticTransferFields.Rate]);
            }

            /// <summary>
            /// AMOUNT_FLAG is a literal column read as a boolean.
            /// </summary>
            public bool GetAmountInTransactionCurrencyFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["AMOUNT_FLAG"]);
            }

            public DateTime GetValueDateInt()
            {
                return Database.GetDateTimeValue(CurrChildRow[DomesticTransferFields.ValueDate]);
            }

            /// <summary>
            /// Reads CHARGE_FLAG as the domestic accessor does, but casts it to
            /// InternationalAllocationOfCharges. The stored Int16 is read the same way, and only
            /// the enum type differs.
            /// </summary>
            public InternationalAllocationOfCharges GetDisbursementFlag()
            {
                return (InternationalAllocationOfCharges)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.DisbursementFlag]);
            }

            public string GetDisbursementAccountInt()
            {
                return Database.GetStringValue(CurrChildRow[PaymentOrderFields.DisbursementAccount]);
            }

            /// <summary>
            /// Declared long but read with GetInt32Value from the literal column R_CHARGE_ACC_ID.
            /// The Int32 result is widened implicitly, so it stays within the Int32 range.
            /// </summary>
            public long GetDisbursementAccountID()
            {
                return Database.GetInt32Value(CurrChildRow["R_CHARGE_ACC_ID"]);
            }

            /// <summary>
            /// Reads PAYMENT_MODE as an Int16 and casts it to InternationalMethodOfPayment rather
            /// than the domestic enum.
            /// </summary>
            public InternationalMethodOfPayment GetMethodOfPayment()
            {
                return (InternationalMethodOfPayment)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.MethodOfPayment]);
            }

            /// <summary>
            /// The currency purchase is kept in three literal columns: flag CUR_PURCHASE_FLAG,
            /// reference CUR_PURCHASE_REF and date CUR_PURCHASE_DATE, read by this getter and the
            /// next two.
            /// </summary>
            public bool GetCurrencyBuyFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["CUR_PURCHASE_FLAG"]);
            }

            public string GetCurrencyBuyReference()
            {
                return Database.GetStringValue(CurrChildRow["CUR_PURCHASE_REF"]);
            }

            public DateTime GetCurrencyBuyDate()
            {
                return Database.GetDateTimeValue(CurrChildRow["CUR_PURCHASE_DATE"]);
            }

            public PurposeType GetPurposeInt()
            {
                return (PurposeType)Database.GetInt16Value(CurrChildRow[DomesticTransferFields.Purpose]);
            }

            /// <summary>
            /// Reads the literal column PAID_WARN. The mode and number getters below use
            /// DomesticTransferFields constants (PAID_WARN_MODE, PAID_WARN_CODE), whose flag
            /// constant is PAID_WARN_FLAG.
            /// </summary>
            public bool GetPayeeReminderFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["PAID_WARN"]);
            }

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

            /// <summary>
            /// Reads the literal PAYM_EXC_FLAG, not DomesticTransferFields.ExclusiveSettlementFlag,
            /// whose text is PAY_EXC_FLAG.
            /// </summary>
            public bool GetExclusiveSettlementFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["PAYM_EXC_FLAG"]);
            }

            public bool GetPriorityFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.PriorityFlag]);
            }

            /// <summary>
            /// SET_OFF_FLAG is a literal column read as a boolean.
            /// </summary>
            public bool GetNettingFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["SET_OFF_FLAG"]);
            }

            public bool GetRTGSFlag()
            {
                return Database.GetBooleanValue(CurrChildRow[DomesticTransferFields.RTGSFlag]);
            }

            /// <summary>
            /// The bilateral instruction is a pair of columns: the boolean INSTRUCTION_FLAG here
            /// and the free text INSTRUCTION_TEXT in the next getter.
            /// </summary>
            public bool GetBilateralInstructionFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["INSTRUCTION_FLAG"]);
            }

            public string GetBilateralInstructionText()
            {
                return Database.GetStringValue(CurrChildRow["INSTRUCTION_TEXT"]);
            }

            /// <summary>
            /// Reads the same TICKET_FLAG column that the domestic accessor reads in GetTicketFlag.
            /// </summary>
            public bool GetTicketFlagInt()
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
            /// Declared int and read with GetInt32Value, so values within the Int32 range come
            /// back from this getter.
            /// </summary>
            public int GetTransferID()
            {
                return Database.GetInt32Value(CurrChildRow["INTRAGRP_TRANSFER_ID"]);
            }

            /// <summary>
            /// SITE_NUMBER is read as Int16, as in the domestic accessor.
            /// </summary>
            public short GetSiteNumberInt()
            {
                return Database.GetInt16Value(CurrChildRow[DomesticTransferFields.SiteNumber]);
            }

            /// <summary>
            /// Uses PaymentOrderFields.TransactionNumber (PAYMENT_CODE), the same text as the
            /// DomesticTransferFields constant the domestic accessor uses.
            /// </summary>
            public string GetTransactionNumberInt()
            {
                return Database.GetStringValue(CurrChildRow[PaymentOrderFields.TransactionNumber]);
            }

            /// <summary>
            /// OCC_FLAG is a literal column, read alongside the OCC_BRANCH code above.
            /// </summary>
            public bool GetCorrespondentOccasionalFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["OCC_FLAG"]);
            }

        }

        #endregion InternationalTreasuryTransferAccessor cass 

        /// <summary>
        /// Stamps the InternationalTreasuryTransfer category on each new entity, matching the value
        /// DoCreateAndFillDs filters on.
        /// </summary>
        protected override InternationalTreasuryTransfer DoNewInstance()
        {
            InternationalTreasuryTransfer newitem = base.DoNewInstance();
            newitem.TransactionCategory = TransactionCategories.InternationalTreasuryTransfer;

            return newitem;
        }

        /// <summary>
        /// Performs the same single-table fill as the domestic manager and changes only the
        /// category value in the WHERE clause. Both managers read the PAYMENT table and are told
        /// apart only by its TYPE column.
        /// </summary>
        protected override void DoCreateAndFillDs()
        {
            m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.OneQuery;
            string strReq = string.Format("SELECT * FROM {0} WHERE {1} = {2}", PaymentTables.PaymentOrder, PaymentOrderFields.TransactionCategory, (int)TransactionCategories.InternationalTreasuryTransfer);// Literal "65"
            m_DSHlpr.CreateAndFillDs(PaymentTables.PaymentOrder, PaymentTables.PaymentOrder, strReq);
        }

    }

}
