/*
 * Manages international transfer payments. It loads only the PAYMENT rows whose TYPE equals the
 * international transfer category, and it stamps that same category on every new instance. After
 * each save to the data set, it records SEPA setup information unless a delete is running.
 * DoDeleteInstance raises the shared isDeleteInstance flag around the base delete, so any
 * DoSaveInstanceChangesToDataSet call made while the flag is up skips the setup step. The nested
 * accessor reads transfer-specific values from the current PAYMENT_INTERNAT_TRANSFER child row and
 * converts each column with a Database helper; two getters resolve suffix ids through
 * CompanySuffixManager.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;
using System.Data;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class InternationalTransferManager : Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.PaymentEntityManager< InternationalTransfer,Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTransfers, InternationalTransferFilter,Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.InternationalTransferManager.InternationalTransferAccessor >
    {
        /// <summary>
        /// Set by DoDeleteInstance while a delete runs, so saves made during the delete do not
        /// record SEPA setup data.
        /// </summary>
        protected bool isDeleteInstance;

        protected override void DoCreateAndFillDs()
        {
            // The helper mode is assigned before CreateAndFillDs is called, so the fill below runs
            // with StandAlone mode already set.
            this.m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.StandAlone;
            // The query is built by joining the table constant with the category's integer value,
            // so PAYMENT rows of other transaction categories are not loaded. The table constant
            // is passed as both of the first two arguments.
            this.m_DSHlpr.CreateAndFillDs(DbObjects.DbObjectConstants.Tables.PAYMENT, DbObjects.DbObjectConstants.Tables.PAYMENT,
                "SELECT * FROM " + DbObjects.DbObjectConstants.Tables.PAYMENT + " WHERE TYPE = " + (int)TransactionCategories.InternationalTransfer);
        }

        protected override InternationalTransfer DoNewInstance()
        {
            // The base creates the instance, and its category is then overwritten. This gives new
            // transfers the same category value that the load query filters on.
            InternationalTransfer instance = base.DoNewInstance();
            instance.TransactionCategory = TransactionCategories.InternationalTransfer;
            return instance;
        }

        protected override void DoDeleteInstance(int pkValue)
        {
            // The flag is raised only for the duration of the base delete.
            this.isDeleteInstance = true;
            // The finally block clears the flag even when the base delete throws. Without it, one
            // failed delete would leave the flag set and stop setup info from being recorded on
            // every later save.
            try
            {
                base.DoDeleteInstance(pkValue);
            }
            finally
            {
                this.isDeleteInstance = false;
            }
        }

        protected override void DoSaveInstanceChangesToDataSet(InternationalTransfer instance)
        {
            // The base save runs first, so the SEPA check below happens only after the base save
            // has returned. If the base save throws, no setup info is added.
            base.DoSaveInstanceChangesToDataSet(instance);

            // Setup info is recorded only for a non-null SEPA transfer whose status is not Blank,
            // and only while no delete is in progress on this manager.
            if (instance != null && instance.IsSEPA && !this.isDeleteInstance && instance.Status != TransactionStatuses.Blank)
            {
                // The instance and the literal "PAYMENT" are passed to AddSetupInfo; the literal
                // is not the table constant used elsewhere in this class.
                this.AddSetupInfo(instance, "PAYMENT");
            }
        }

        /// <summary>
        /// This class is used for accessing the InternationalTransfer properties replacing the base accessor
        /// </summary>
        public class InternationalTransferAccessor : PaymentEntityManager< InternationalTransfer,Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets.dsInternationalTransfers, InternationalTransferFilter,Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.InternationalTransferManager.InternationalTransferAccessor >.PaymentEntityAccessor
        {
            /// <summary>
            /// Every call fetches the row again through GetCurrChildRow, so each getter reads
            /// whatever child row is current at the moment it is called. A getter that reads
            /// several columns, such as GetInvoices, fetches it once per column.
            /// </summary>
            protected DataRow CurrChildRow
            {
                get
                {
                    return this.GetCurrChildRow("PAYMENT_INTERNAT_TRANSFER");
                }
            }

            /// <summary>
            /// Each getter below reads one column of the child row through the matching Database
            /// helper. Column names often differ from method names: the applicant code comes from
            /// BENEFICIARY_CMP and the issuing branch from BRANCH_CODE.
            /// </summary>
            public string GetApplicantCodeInt()
            {
                return Database.GetStringValue(this.CurrChildRow["BENEFICIARY_CMP"]);
            }

            public string GetIssuingBranch()
            {
                return Database.GetStringValue(this.CurrChildRow["BRANCH_CODE"]);
            }

            /// <summary>
            /// The THP beneficiary code is stored in BENEFICIARY_CLIENT, while the THP payee code
            /// below comes from CLIENT_CODE.
            /// </summary>
            public string GetTHPBeneficiaryCodeInt()
            {
                return Database.GetStringValue(this.CurrChildRow["BENEFICIARY_CLIENT"]);
            }

            public string GetTHPPayeeCodeInt()
            {
                return Database.GetStringValue(this.CurrChildRow["CLIENT_CODE"]);
            }

            /// <summary>
            /// Both correspondent values share the OCC_ column prefix with the occasional flag read
            /// by GetCorrespondentOccasionalFlag.
            /// </summary>
            public string GetCorrespondentBranchCode()
            {
                return Database.GetStringValue(this.CurrChildRow["OCC_BRANCH"]);
            }

            public string GetCorrespondentBICCode()
            {
                return Database.GetStringValue(this.CurrChildRow["CORRESPONDENT"]);
            }

            public decimal GetRate()
            {
                return Database.GetDecimalValue(this.CurrChildRow["RATE"]);
            }

            public bool GetAmountInTransactionCurrencyFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["AMOUNT_FLAG"]);
            }

            /// <summary>
            /// The value date is stored in the SELL_BY_DATE column.
            /// </summary>
            public System.DateTime GetValueDateInt()
            {
                return Database.GetDateTimeValue(this.CurrChildRow["SELL_BY_DATE"]);
            }

            /// <summary>
            /// The stored Int16 is widened to int and cast to the enum. C# does not check enum
            /// casts, so a value with no named member still comes back as an enum value. For
            /// example, a stored 2 becomes whatever member has value 2.
            /// </summary>
            public Raldevio.Universe.Payment.Services.CommonElements.InternationalAllocationOfCharges GetDisbursementFlag()
            {
                return (Raldevio.Universe.Payment.Services.CommonElements.InternationalAllocationOfCharges)(int)Database.GetInt16Value(this.CurrChildRow["CHARGE_FLAG"]);
            }

            public string GetDisbursementAccountInt()
            {
                return Database.GetStringValue(this.CurrChildRow["CHARGE_ACC"]);
            }

            /// <summary>
            /// The value is read with GetInt32Value and widened to long, so the result always lies
            /// within the int range.
            /// </summary>
            public long GetDisbursementAccountID()
            {
                return Database.GetInt32Value(this.CurrChildRow["R_CHARGE_ACC_ID"]);
            }

            public Raldevio.Universe.Payment.WorkFlow.TransferManagement.InternationalMethodOfPayment GetMethodOfPayment()
            {
                // Converted through Int16 and int in the same way as GetDisbursementFlag; unnamed
                // stored values pass through unchanged.
                return (Raldevio.Universe.Payment.WorkFlow.TransferManagement.InternationalMethodOfPayment)(int)Database.GetInt16Value(this.CurrChildRow["PAYMENT_MODE"]);
            }

            public bool GetCurrencyBuyFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["CUR_PURCHASE_FLAG"]);
            }

            public string GetCurrencyBuyReference()
            {
                return Database.GetStringValue(this.CurrChildRow["CUR_PURCHASE_REF"]);
            }

            public System.DateTime GetCurrencyBuyDate()
            {
                return Database.GetDateTimeValue(this.CurrChildRow["CUR_PURCHASE_DATE"]);
            }

            public string GetPurpose2()
            {
                return Database.GetStringValue(this.CurrChildRow["PURPOSE2"]);
            }

            public bool GetPayeeReminderFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["PAID_WARN"]);
            }

            public Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode GetPayeeReminderMode()
            {
                // Both reminder-mode getters read Int16 columns (PAID_WARN_MODE here,
                // WARN_BANK_MODE below) and cast them to ReminderMode without range checks.
                return (Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode)(int)Database.GetInt16Value(this.CurrChildRow["PAID_WARN_MODE"]);
            }

            public string GetPayeeReminderNumber()
            {
                return Database.GetStringValue(this.CurrChildRow["PAID_WARN_CODE"]);
            }

            public bool GetPayeeBankReminderFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["WARN_BANK_FLAG"]);
            }

            public Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode GetPayeeBankReminderMode()
            {
                return (Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode)(int)Database.GetInt16Value(this.CurrChildRow["WARN_BANK_MODE"]);
            }

            public string GetPayeeBankReminderNumber()
            {
                return Database.GetStringValue(this.CurrChildRow["WARN_BANK_CODE"]);
            }

            public bool GetContractSettlementFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["CONTRACT_PAY"]);
            }

            public bool GetIntercompanyFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["INTRA_GROUP_PAY"]);
            }

            public bool GetBeneficiaryIDRequiredFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["IDENT_FLAG"]);
            }

            public bool GetExclusiveSettlementFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["PAYM_EXC_FLAG"]);
            }

            public bool GetPriorityFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["PRIORITY"]);
            }

            /// <summary>
            /// The netting flag is stored in the SET_OFF_FLAG column.
            /// </summary>
            public bool GetNettingFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["SET_OFF_FLAG"]);
            }

            public bool GetRTGSFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["RTGS_FLAG"]);
            }

            public bool GetBilateralInstructionFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["INSTRUCTION_FLAG"]);
            }

            public string GetBilateralInstructionText()
            {
                return Database.GetStringValue(this.CurrChildRow["INSTRUCTION_TEXT"]);

            }

            public bool GetTicketFlagInt()
            {
                return Database.GetBooleanValue(this.CurrChildRow["TICKET_FLAG"]);
            }

            public bool GetConfirmFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["CONFIRM_FLAG"]);
            }

            /// <summary>
            /// The remittance flag is read from DEPOSIT_FLAG.
            /// </summary>
            public bool GetRemittanceFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["DEPOSIT_FLAG"]);
            }

            /// <summary>
            /// The transfer id comes from INTERNAT_TRANSFER_ID on the child row, not from the
            /// parent payment row.
            /// </summary>
            public int GetTransferID()
            {
                return Database.GetInt32Value(this.CurrChildRow["INTERNAT_TRANSFER_ID"]);
            }

            public short GetSiteNumberInt()
            {
                return Database.GetInt16Value(this.CurrChildRow["SITE_NUMBER"]);
            }

            /// <summary>
            /// The transaction number is read from PAYMENT_CODE.
            /// </summary>
            public string GetTransactionNumberInt()
            {
                return Database.GetStringValue(this.CurrChildRow["PAYMENT_CODE"]);
            }

            public bool GetCorrespondentOccasionalFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["OCC_FLAG"]);
            }

            public bool GetBeneficiaryTHPOccasionalFlag()
            {
                return Database.GetBooleanValue(this.CurrChildRow["BEN_THP_EXTRA_FLAG"]);
            }

            public Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType GetPurposeInt()
            {
                // The purpose is stored in the AIM column as Int16 and cast to PurposeType without
                // validation.
                return (Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType)(int)Database.GetInt16Value(this.CurrChildRow["AIM"]);
            }

            public bool GetDirect()
            {
                return Database.GetBooleanValue(this.CurrChildRow["DIRECT_FLAG"]);
            }

            public string GetBeneficiaryReference()
            {
                return Database.GetStringValue(this.CurrChildRow["BENEF_REFER"]);
            }

            public bool GetFinancialOperation()
            {
                return Database.GetBooleanValue(this.CurrChildRow["FINOPER_FLAG"]);
            }

            public string GetNIF()
            {
                return Database.GetStringValue(this.CurrChildRow["NIF"]);
            }

            public string GetNOF()
            {
                return Database.GetStringValue(this.CurrChildRow["NOF"]);
            }

            public string GetISINCode()
            {
                return Database.GetStringValue(this.CurrChildRow["ISIN_CODE"]);
            }

            public Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines6 GetInvoices()
            {
                // A new StringLines6 is built on every call. INVOICE1 through INVOICE6 are copied
                // into Line1 through Line6 in order, so changing the returned object does not
                // alter the row.
                Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines6 value =
                    new Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines6();
                value.Line1 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE1"]);
                value.Line2 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE2"]);
                value.Line3 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE3"]);
                value.Line4 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE4"]);
                value.Line5 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE5"]);
                value.Line6 =
                    Database.GetStringValue(this.CurrChildRow["INVOICE6"]);
                return value;
            }

            public string GetPayorSuffix()
            {
                // Reads the company suffix id from CMP_SUFF.
                int cmpSuffId
                    = Database.GetInt32Value(this.CurrChildRow["CMP_SUFF"]);
                // Only a positive id triggers a lookup. For example, an id of 0 or -1 gives null
                // without calling CompanySuffixManager, while an id of 7 is looked up.
                Raldevio.Universe.Payment.Services.CommonElements.CompanySuffix cmpSuff
                    = cmpSuffId > 0
                        ? Raldevio.Universe.Payment.Services.CommonElements.CompanySuffixManager.Instance.GetInstance(cmpSuffId)
                        : null;
                // A failed lookup and a non-positive id both end here with null; otherwise the
                // suffix text is returned.
                if (cmpSuff != null)
                {
                    return cmpSuff.Suffix;
                }
                return null;
            }

            public string GetApplicantSuffix()
            {
                // Resolves BENEFICIARY_SUFF the same way GetPayorSuffix resolves CMP_SUFF: a
                // non-positive id or a null lookup yields null.
                int cmpSuffId
                    = Database.GetInt32Value(this.CurrChildRow["BENEFICIARY_SUFF"]);
                Raldevio.Universe.Payment.Services.CommonElements.CompanySuffix cmpSuff
                    = cmpSuffId > 0
                        ? Raldevio.Universe.Payment.Services.CommonElements.CompanySuffixManager.Instance.GetInstance(cmpSuffId)
                        : null;
                if (cmpSuff != null)
                {
                    return cmpSuff.Suffix;
                }
                return null;
            }

        }

    }
}
