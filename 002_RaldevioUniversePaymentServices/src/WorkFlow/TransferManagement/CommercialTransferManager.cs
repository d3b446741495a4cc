/*
 * Serves commercial payments. New instances are stamped with the CommercialPayments category, and
 * the data set is filled only with PAYMENT rows of that category, so everything this manager
 * creates also matches what it loads. The nested accessor adds getters for commercial-specific
 * fields. These read from the PAYMENT_COMMERC_TRANSFER child row of the current payment row, while
 * the inherited PaymentEntityAccessor getters read the PAYMENT row itself. Several getters with a
 * Com suffix read a column that also exists on the parent row, such as BENEFICIARY_CMP or
 * SELL_BY_DATE. They return the child row's copy, which can differ from the parent's.
 */
using System.Data;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    #region CommercialTransferEntityManager Class

    /// <summary>
    /// Class Of type EntityManager of CommercialTransfers.
    /// </summary>
    public class CommercialTransferManager : PaymentEntityManager<CommercialTransfer, dsCommercialTransfers, CommercialTransferFilter, CommercialTransferManager.CommercialTransferAccessor>
    {
        #region Methods

        #region Protected

        /// <summary>
        /// Create a new Instance;.
        /// </summary>
        /// <returns>
        /// A new Instance of CommercialTransfer.
        /// </returns>
        protected override CommercialTransfer DoNewInstance()
        {
            // The base creates and initialises the instance first; the category is set afterwards
            // so no base default can overwrite it.
            var lNew = base.DoNewInstance();
            // Without this, a new instance would not carry the TYPE value that DoCreateAndFillDs
            // filters on, so after a reload it would no longer belong to this manager's data set.
            lNew.TransactionCategory = TransactionCategories.CommercialPayments;
            return lNew;
        }

        protected override void DoCreateAndFillDs()
        {
            // The mode must be set before CreateAndFillDs runs, because it governs how that call
            // issues its table requests: all of them in one statement rather than one per table.
            m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.AllRequestsInOneStatement;
            // The integer value of the enum is appended to the SQL text, so for a category value
            // of, say, 3 the query ends in "WHERE TYPE = 3". This is the same TYPE column that
            // GetTransactionCategory reads back.
            m_DSHlpr.CreateAndFillDs("PAYMENT", "PAYMENT", "SELECT * FROM PAYMENT WHERE TYPE = " + (int)TransactionCategories.CommercialPayments);
        }
        #endregion Protected

        #endregion Methods

        /// <summary>
        /// Uses the inherited payment getters for parent-row columns and adds child-row getters
        /// below. Each of those getters calls CurrChildRow again.
        /// </summary>
        public class CommercialTransferAccessor : PaymentEntityAccessor
        {
            /// <summary>
            /// Evaluated on every access, so each getter looks up the child row of whatever payment
            /// row is current at that moment.
            /// </summary>
            protected DataRow CurrChildRow
            {
                get
                {
                    return GetCurrChildRow("PAYMENT_COMMERC_TRANSFER");
                }
            }

            /// <summary>
            /// Gets ApplicantCode.
            /// </summary>
            /// <returns></returns>
            public string GetApplicantCodeCom()
            {
                // Reads BENEFICIARY_CMP from the child row; the inherited GetApplicantCode reads
                // the same column name from the PAYMENT row.
                return Database.GetStringValue(CurrChildRow["BENEFICIARY_CMP"]);
            }

            /// <summary>
            /// Gets IssuingBranch.
            /// </summary>
            /// <returns></returns>
            public string GetIssuingBranch()
            {
                return Database.GetStringValue(CurrChildRow["BRANCH_CODE"]);
            }

            /// <summary>
            /// Gets THPBeneficiaryCode.
            /// </summary>
            /// <returns></returns>
            public string GetTHPBeneficiaryCodeCom()
            {
                // Child-row counterpart of GetTHPBeneficiaryCode, which reads BENEFICIARY_CLIENT
                // on the parent row.
                return Database.GetStringValue(CurrChildRow["BENEFICIARY_CLIENT"]);
            }

            /// <summary>
            /// Gets THPPayeeCode.
            /// </summary>
            /// <returns></returns>
            public string GetTHPPayeeCodeCom()
            {
                // Child-row counterpart of GetTHPPayeeCode, which reads CLIENT_CODE on the parent
                // row.
                return Database.GetStringValue(CurrChildRow["CLIENT_CODE"]);
            }

            /// <summary>
            /// Gets Rate.
            /// </summary>
            /// <returns></returns>
            public decimal GetRate()
            {
                return Database.GetDecimalValue(CurrChildRow["RATE"]);
            }

            /// <summary>
            /// Gets ValueDate.
            /// </summary>
            /// <returns></returns>
            public System.DateTime GetValueDateCom()
            {
                // The child row's SELL_BY_DATE; GetValueDate in the base accessor returns the
                // parent row's value of that column.
                return Database.GetDateTimeValue(CurrChildRow["SELL_BY_DATE"]);
            }

            /// <summary>
            /// Gets DisbursementFlag.
            /// </summary>
            /// <returns></returns>
            public InternationalAllocationOfCharges GetDisbursementFlag()
            {
                // The stored 16-bit value is cast straight to the enum; a value with no defined
                // member still yields that number as the enum.
                return (InternationalAllocationOfCharges)Database.GetInt16Value(CurrChildRow["CHARGE_FLAG"]);
            }

            /// <summary>
            /// Gets DisbursementAccountID.
            /// </summary>
            /// <returns></returns>
            public long GetDisbursementAccountID()
            {
                // The column is read as a 32-bit integer and widened to the long return type. By
                // contrast, GetDebitAccountID in the base reads a 64-bit value.
                return Database.GetInt32Value(CurrChildRow["R_CHARGE_ACC_ID"]);
            }

            /// <summary>
            /// Gets MethodOfPayment.
            /// </summary>
            /// <returns></returns>
            public CommercialMethodOfPayment GetMethodOfPayment()
            {
                return (CommercialMethodOfPayment)Database.GetInt16Value(CurrChildRow["PAYMENT_MODE"]);
            }

            /// <summary>
            /// Gets MethodOfPaymentComment.
            /// </summary>
            /// <returns></returns>
            public string GetMethodOfPaymentComment()
            {
                return Database.GetStringValue(CurrChildRow["PAYMENT_MODE_BEN"]);
            }

            /// <summary>
            /// Gets CurrencyBuyReference.
            /// </summary>
            /// <returns></returns>
            public string GetCurrencyBuyReference()
            {
                return Database.GetStringValue(CurrChildRow["CUR_PURCHASE_REF"]);
            }

            /// <summary>
            /// Gets CurrencyBuyDate.
            /// </summary>
            /// <returns></returns>
            public System.DateTime GetCurrencyBuyDate()
            {
                return Database.GetDateTimeValue(CurrChildRow["CUR_PURCHASE_DATE"]);
            }

            /// <summary>
            /// Gets CommercialFunction.
            /// </summary>
            /// <returns></returns>
            public string GetCommercialFunction()
            {
                return Database.GetStringValue(CurrChildRow["TRADING_CODE"]);
            }

            /// <summary>
            /// Gets FinancingFlag.
            /// </summary>
            /// <returns></returns>
            public FinancingMode GetFinancingFlag()
            {
                // The short is widened to int before the enum cast; the resulting FinancingMode
                // value is unchanged.
                return (FinancingMode)(int)Database.GetInt16Value(CurrChildRow["FIN_TRANSFER_FLAG"]);
            }

            /// <summary>
            /// Gets InterestRate.
            /// </summary>
            /// <returns></returns>
            public string GetInterestRate()
            {
                return Database.GetStringValue(CurrChildRow["RATE_CODE"]);
            }

            /// <summary>
            /// Gets InterestMargin.
            /// </summary>
            /// <returns></returns>
            public decimal GetInterestMargin()
            {
                return Database.GetDecimalValue(CurrChildRow["MARGIN"]);
            }

            /// <summary>
            /// Gets TicketFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetTicketFlagCom()
            {
                return Database.GetBooleanValue(CurrChildRow["TICKET_FLAG"]);
            }

            /// <summary>
            /// Gets ConfirmFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetConfirmFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["CONFIRM_FLAG"]);
            }

            /// <summary>
            /// Gets RemittanceFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetRemittanceFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["DEPOSIT_FLAG"]);
            }
            #region ManipulationTransfers

            /// <summary>
            /// Gets TransferID.
            /// </summary>
            /// <returns></returns>
            public int GetTransferID()
            {
                // Identifier of the commercial child record, distinct from the PAYMENT_ID the base
                // GetPaymentID reads from the parent row.
                return Database.GetInt32Value(CurrChildRow["COMMERC_TRANSFER_ID"]);
            }
            #endregion ManipulationTransfers

            /// <summary>
            /// Gets SiteNumber.
            /// </summary>
            /// <returns></returns>
            public short GetSiteNumberCom()
            {
                // Child-row SITE_NUMBER; GetSiteNumber in the base reads the parent row's column.
                return Database.GetInt16Value(CurrChildRow["SITE_NUMBER"]);
            }

            /// <summary>
            /// Gets TransactionNumber.
            /// </summary>
            /// <returns></returns>
            public string GetTransactionNumberCom()
            {
                // Child-row PAYMENT_CODE; the base GetTransactionNumber reads it from the parent
                // row.
                return Database.GetStringValue(CurrChildRow["PAYMENT_CODE"]);
            }

            /// <summary>
            /// Reads BEN_THP_EXTRA_FLAG on the child row. This is a different column from
            /// THP_EXTRA_FLAG, which GetTHPOccasionalFlag reads on the parent row.
            /// </summary>
            public bool GetBeneficiaryTHPOccasionalFlag()
            {
                return Database.GetBooleanValue(CurrChildRow["BEN_THP_EXTRA_FLAG"]);
            }
        }
    }
    #endregion CommercialTransferEntityManager Class
}
