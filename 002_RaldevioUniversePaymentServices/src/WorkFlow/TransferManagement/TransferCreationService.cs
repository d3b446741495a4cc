/*
 * Builds and saves a payment transfer from either a cash transaction or a netting post source.
 * Both public entry points follow the same path: the source's transaction code is resolved to a
 * category, and a matching entity manager creates a new transfer. An optional template then fills
 * defaults, and Initialize copies source values over them, with InitializeNettingTransfer adding
 * netting-specific fields. The transfer is saved only if its validation reports Ok. The
 * entityManager field ties the steps together: GetTransactionEntity sets it and SaveEntity uses
 * it, so an entity must be created on this instance before it is saved.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    using System;
    using Core.Services.CommonElements;
    using Core.Services.ReSharper;
    using Core.Services.TransferManagement;
    using Core.Services.TransferManagement.Interfaces;
    using Kernel.Data;
    using Kernel.Entities;
    using Setup.Services.AccountsID;
    using Setup.Services.CashFlowModel;
    using WorkFlow.TransferManagement.Interfaces;
    using WorkFlow.TransferManagement.Validators;
    using Raldevio.Universe.Core.DbInteraction.Filters;
    using Raldevio.Universe.Core.Security.SecurityManagement;
    using Raldevio.Universe.Core.Udf.Services.Entities;
    using Raldevio.Universe.Payment.Services.CommonElements;

    public partial class TransferCreationService : IDisposable
    {
        private const string CASH_TRN_CODE_PREFIX = "CP";
        /// <summary>
        /// Set by GetTransactionEntity on every creation and used by SaveEntity for the same
        /// transfer; Dispose clears it.
        /// </summary>
        private IBasePaymentEntityManager entityManager;

        public void Dispose()
        {
            this.entityManager = null;
        }

        /// <summary>
        /// Returns true only when the cash transaction is found, a ledger value date is found, and
        /// the transfer is built, validated and saved. On success the ref argument is replaced by
        /// the transfer number that Initialize wrote back onto the cash transaction.
        /// </summary>
        public bool CreatePaiementFromCash(ref string cashTransactionCode, int siteNumber)
        {
            var cashTransactionManager = new CashTransactionsManager();
            CashTransaction cashTransaction;

            // The current security feature is captured so the finally block can restore it even
            // when a step throws.
            var lastSecurityFeature = SecurityManager.Instance.SecurityFeature;

            try
            {
                SecurityManager.Instance.SecurityFeature = SecurityFeature.Level5;

                DateTime valueDate;
                // Short-circuit order matters: the value date lookup needs the loaded transaction,
                // and no transfer is built unless both lookups succeed.
                if (cashTransactionManager.TryGetCashTransaction(cashTransactionCode, siteNumber, out cashTransaction) &&
                    this.TryGetValueDate(cashTransaction, out valueDate) &&
                    this.CreatePaiementFromCahsTransaction(cashTransaction, valueDate))
                {
                    cashTransactionCode = cashTransaction.TransactionNumber;

                    // The cash transaction is saved only after the transfer has been saved, so it
                    // keeps the transfer number assigned during Initialize.
                    cashTransactionManager.SaveInstanceChangesToDataSet(cashTransaction);
                    cashTransactionManager.SaveAllChangesToDB();
                    return true;
                }
            }
            finally
            {
                SecurityManager.Instance.SecurityFeature = lastSecurityFeature;
            }

            return false;
        }

        /// <summary>
        /// A source that is not an IPaymentTrnNettingPostSource becomes null and the overload
        /// returns false. The value date passed is the DB-null sentinel, so Initialize falls back
        /// to the source's transaction date.
        /// </summary>
        public bool CreatePaiementFromNettingTransaction(IPaymentTrnPostSource sourceTransaction)
        {
            return this.CreatePaiementFromNettingTransaction(sourceTransaction as IPaymentTrnNettingPostSource, Database.DATETIME_DEF_VALUE_FOR_DBNULL);
        }

        /// <summary>
        /// Looks for the cash ledger entry posted for this cash transaction: same site, the
        /// transaction's debit account, and an external key of the "CP" prefix plus the cash
        /// transaction code (code "123" gives "CP123"). The out value stays the DB-null sentinel
        /// whenever false is returned.
        /// </summary>
        private bool TryGetValueDate(CashTransaction cashTransaction, out DateTime valueDate)
        {
            valueDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;

            if (cashTransaction == null)
            {
                return false;
            }

            CashLedgerFilter filter = new CashLedgerFilter();

            filter.AddExpression(filter.CashLedgerSiteNumberFilter == cashTransaction.SiteNumber);
            filter.AddExpression(filter.CashLedgerAccountCodeFilter == cashTransaction.DebitAccountCode);
            filter.AddExpression(filter.CashLedgerExtKey_Filter == CASH_TRN_CODE_PREFIX + cashTransaction.CashTransactionCode);

            // Loads into the shared CashLedgerManager instance, so the accessor read next reflects
            // this filter's result.
            CashLedgerManager.Instance.Load(filter);
            var cashLedgerEntries = CashLedgerManager.Instance.GetAccessorForAllInstances();

            if (cashLedgerEntries != null && cashLedgerEntries.Count > 0)
            {
                // The value date is taken from the accessor's current entry; if it is null, false
                // is returned even though entries were counted.
                var cashLedger = cashLedgerEntries.Current;

                if (cashLedger != null)
                {
                    valueDate = cashLedger.ValueDate;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Only categories accepted by IsCashDataReadyForPost are posted from cash. An unknown
        /// transaction code yields None, which fails that check.
        /// </summary>
        private bool CreatePaiementFromCahsTransaction([NotNull] IPaymentTrnPostSource sourceTransaction, DateTime valueDate)
        {
            TransactionCategories transactionCatergory = this.GetTransactionCategory(sourceTransaction.TransactionCode);

            if (!IsCashDataReadyForPost(transactionCatergory))
            {
                return false;
            }

            // The transfer entity is disposed when the block ends, after it has been saved.
            using (IPaymentBaseEntity transfer = this.GetTransactionEntity(transactionCatergory))
            {
                if (transfer == null)
                {
                    return false;
                }

                var isTemplateUsed = this.TrySetTransferDefaultsByTemplate(transfer, sourceTransaction.TransactionCode, sourceTransaction.DebitAccountCode);

                // Initialize runs after the template so that source values can override template
                // defaults. Saving happens only when the entity's validation returns Ok.
                if (Initialize(sourceTransaction, transfer, valueDate, isTemplateUsed) && transfer.IsValid() == EntityValidationStatus.Ok)
                {
                    this.SaveEntityToDB(transfer);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// The source's original transaction number is kept because Initialize overwrites it with
        /// the new transfer number. After a successful save, the new number goes to
        /// PostedTransactionCode and the original number is put back.
        /// </summary>
        private bool CreatePaiementFromNettingTransaction(IPaymentTrnNettingPostSource sourceTransaction, DateTime valueDate)
        {
            if (sourceTransaction == null)
            {
                return false;
            }

            TransactionCategories transactionCatergory = this.GetTransactionCategory(sourceTransaction.TransactionCode);

            using (IPaymentBaseEntity transfer = this.GetTransactionEntity(transactionCatergory))
            {
                if (transfer == null)
                {
                    return false;
                }

                var isTemplateUsed = this.TrySetTransferDefaultsByTemplate(transfer, sourceTransaction.TransactionCode, sourceTransaction.DebitAccountCode);
                var transactionCode = sourceTransaction.TransactionNumber;

                // InitializeNettingTransfer runs after Initialize and overrides some of its
                // values, such as the source type and the debit account ID.
                if (Initialize(sourceTransaction, transfer, valueDate, isTemplateUsed) &&
                    InitializeNettingTransfer(sourceTransaction, transfer, isTemplateUsed) &&
                    transfer.IsValid() == EntityValidationStatus.Ok)
                {
                    this.SaveEntityToDB(transfer);

                    sourceTransaction.PostedTransactionCode = transfer.TransactionNumber;
                    sourceTransaction.TransactionNumber = transactionCode;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Copies source values onto the new transfer. When a template was applied, a non-empty or
        /// non-zero source value still wins, and the template value is kept only where the source
        /// is empty or zero. Returns false when the entity does not implement the interface its
        /// category requires.
        /// </summary>
        private static bool Initialize(
           [NotNull] IPaymentTrnPostSource sourceTransaction, 
           [NotNull] IPaymentBaseEntity transfer, 
           DateTime valueDate, 
           bool isTemplateUsed)
        {
            // --*************** Initialize from Post process transaction

            var transactionCatergory = transfer.TransactionCategory;
            var isTreasury = IsTreasuryTransaction(transactionCatergory);

            // The cash flag is set to the same treasury test held in isTreasury.
            transfer.CashFlag = IsTreasuryTransaction(transactionCatergory);
            if (isTemplateUsed)
            {
                // The debit account is reassigned after the template was applied, so the source's
                // debit account wins when a template is used.
                transfer.DebitAccount = sourceTransaction.DebitAccountCode;
            }

            transfer.TransactionCode = GetStringPropertyIfExists(isTemplateUsed, transfer.TransactionCode, sourceTransaction.TransactionCode);
            // The company code comes from the transfer's debit account company, not from the
            // source.
            transfer.CompanyCode = transfer.DebitAccountCompanyCode;
            transfer.CurrencyCode = GetStringPropertyIfExists(isTemplateUsed, transfer.CurrencyCode, sourceTransaction.CurrencyCode);
            transfer.Reasons.Line1 = GetStringPropertyIfExists(isTemplateUsed, transfer.Reasons.Line1, sourceTransaction.Description);
            // The caller passes an ID of 0, so the debit account ID is always looked up from the
            // account code.
            transfer.DebitAccountID = GetAccountID(sourceTransaction.DebitAccountCode, 0);

            transfer.Amount = GetPropertyIfExists(isTemplateUsed, transfer.Amount, sourceTransaction.TransactionAmount);
            transfer.TransactionDate = sourceTransaction.TransactionDate;
            transfer.THPOccasionalFlag = false;
            transfer.Source.Type = TransferSourceType.BackOffice;
            transfer.Source.Text = sourceTransaction.Source;

            // A new transfer number is generated from the company and transaction code and written
            // to both the transfer and the source. The callers rely on this write-back to report
            // the number.
            var transactionCode = TransactionCodeManager.GenerateTransactionNumber(transfer.CompanyCode, transfer.TransactionCode);
            transfer.TransactionNumber = transactionCode;
            sourceTransaction.TransactionNumber = transactionCode;

            InitializeUDF(sourceTransaction, transfer, isTemplateUsed);

            // --*************** Set type specific values
            IPaymentInternalBaseEntity transferInternal = null;

            // Treasury transfers must be internal entities; the payee company code is copied only
            // when the payee account entity resolves.
            if (isTreasury)
            {
                transferInternal = transfer as IPaymentInternalBaseEntity;
                if (transferInternal == null)
                {
                    return false;
                }

                transferInternal.CmpPayeeAccount = GetStringPropertyIfExists(isTemplateUsed, transferInternal.CmpPayeeAccount, sourceTransaction.CreditAccountCode);
                if (transferInternal.CmpPayeeAccountEntity != null)
                {
                    transferInternal.CmpPayeeCode = transferInternal.CmpPayeeAccountEntity.CompanyCode;
                }

                transferInternal.CmpPayeeAccountID = GetAccountID(sourceTransaction.CreditAccountCode, 0);
            }

            var typedTransferBaseEntity = transfer as ITypedPaymentBaseEntity;

            if (typedTransferBaseEntity != null)
            {
                typedTransferBaseEntity.ApplicantCode = transfer.DebitAccountCompanyCode;
                typedTransferBaseEntity.IssuingBranch = transfer.DebitAccountBranchCode;

                // The DB-null sentinel means no ledger value date was found, so the source's
                // transaction date is used. Netting always takes this path.
                if (valueDate == Database.DATETIME_DEF_VALUE_FOR_DBNULL)
                {
                    valueDate = sourceTransaction.TransactionDate;
                }

                typedTransferBaseEntity.ValueDate = valueDate;
                typedTransferBaseEntity.Rate = GetPropertyIfExists(isTemplateUsed, typedTransferBaseEntity.Rate, sourceTransaction.Rate);
            }

            // --*************** Set type specific values
            switch (transactionCatergory)
            {
                case TransactionCategories.DomesticTreasuryTransfer:
                    var domesticTreasuryTransfer = transfer as IDomesticTreasuryTransfer;

                    if (domesticTreasuryTransfer == null)
                    {
                        return false;
                    }

                    if (!isTemplateUsed)
                    {
                        domesticTreasuryTransfer.MethodOfPayment = Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment.Standard;
                    }

                    break;
                // Requires transferInternal, which is set only in the treasury branch above. The
                // beneficiary company is taken from the payee company resolved there.
                case TransactionCategories.InternationalTreasuryTransfer:
                    var intTreasuryTransfer = transfer as IInternationalTreasuryTransfer;

                    if (transferInternal == null || intTreasuryTransfer == null)
                    {
                        return false;
                    }

                    intTreasuryTransfer.AmountInTransactionCurrencyFlag = true;
                    intTreasuryTransfer.Rate = GetPropertyIfExists(isTemplateUsed, intTreasuryTransfer.Rate, sourceTransaction.Rate);
                    intTreasuryTransfer.CmpBeneficiaryCode = transferInternal.CmpPayeeCode;

                    // Standard payment method and shared charges are set only without a template,
                    // so template choices are kept.
                    if (!isTemplateUsed)
                    {
                        intTreasuryTransfer.MethodOfPayment = Raldevio.Universe.Payment.WorkFlow.TransferManagement.InternationalMethodOfPayment.Standard;
                        intTreasuryTransfer.DisbursementFlag = InternationalAllocationOfCharges.IntChgMode_IssuerAndBeneficiary;
                    }

                    break;
            }

            var typedFormatValidator = transfer.Validator as ITypedPaymentBaseFormatValidator;

            // Falls back to 16 characters when the validator is not a typed format validator. A
            // 20-character reference with a limit of 16 keeps its first 16 characters.
            var referenceLength = typedFormatValidator != null ? typedFormatValidator.ReferenceLength : 16;

            transfer.Reference = sourceTransaction.Reference.Length > referenceLength
                    ? sourceTransaction.Reference.Substring(0, referenceLength)
                    : sourceTransaction.Reference;

            return true;
        }

        /// <summary>
        /// Applies netting-specific values after Initialize. Account IDs supplied by the netting
        /// source are used when greater than zero; otherwise they are looked up from the account
        /// code. Non-treasury transfers require both an external entity and an external netting
        /// source, or false is returned.
        /// </summary>
        private static bool InitializeNettingTransfer(
          [NotNull] IPaymentTrnNettingPostSource nettingPostSource,
          [NotNull] IPaymentBaseEntity transfer,
          bool isTemplateUsed)
        {
            transfer.Source.Type = TransferSourceType.NettingProcess;
            transfer.DebitAccountID = nettingPostSource.DebitAccountId > 0 ? nettingPostSource.DebitAccountId : GetAccountID(nettingPostSource.DebitAccountCode, 0);

            var transferExternal = (IPaymentExternalBaseEntity)null;

            // --*************** Set type specific values
            var isTreasury = IsTreasuryTransaction(transfer.TransactionCategory);

            if (isTreasury)
            {
                var transferInternal = transfer as IPaymentInternalBaseEntity;

                if (transferInternal == null)
                {
                    return false;
                }

                transferInternal.CmpPayeeAccountID = nettingPostSource.CreditAccountId > 0 ? nettingPostSource.CreditAccountId : GetAccountID(nettingPostSource.CreditAccountCode, 0);
            }
            else
            {
                transferExternal = transfer as IPaymentExternalBaseEntity;
                var externalPostSource = nettingPostSource as IPaymentTrnNettingExternalPostSource;

                if (transferExternal == null || externalPostSource == null)
                {
                    return false;
                }

                // The payee code is always copied. The payee currency and account ID are copied
                // only when the source carries a positive credit account ID.
                transferExternal.THPPayeeCode = externalPostSource.THPPayeeCode;
                if (externalPostSource.CreditAccountId > 0)
                {
                    transferExternal.THPPayeeCurrencyCode = externalPostSource.THPAccountCurrency;
                    transferExternal.THPPayeeAccountID = externalPostSource.CreditAccountId;
                }
            }

            var typedTransferBaseEntity = transfer as ITypedPaymentBaseEntity;

            if (typedTransferBaseEntity != null)
            {
                // A non-empty applicant from the netting source replaces the debit-account company
                // code set by Initialize.
                typedTransferBaseEntity.ApplicantCode = !string.IsNullOrEmpty(nettingPostSource.Applicant) ? nettingPostSource.Applicant : transfer.DebitAccountCompanyCode;
            }

            // --*************** Set type specific values
            switch (transfer.TransactionCategory)
            {
                case TransactionCategories.DomesticTransfer:
                    var domesticTransfer = transfer as IDomesticTransfer;

                    if (domesticTransfer == null)
                    {
                        return false;
                    }

                    if (!isTemplateUsed)
                    {
                        domesticTransfer.MethodOfPayment = Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment.Standard;
                        domesticTransfer.Purpose = Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType.Standard;
                    }

                    break;
                // transferExternal is set only in the non-treasury branch, so a treasury transfer
                // reaching this category returns false.
                case TransactionCategories.InternationalTransfer:
                    var intTransfer = transfer as IInternationalTransfer;

                    if (transferExternal == null || intTransfer == null)
                    {
                        return false;
                    }

                    intTransfer.AmountInTransactionCurrencyFlag = true;
                    intTransfer.Rate = GetPropertyIfExists(isTemplateUsed, intTransfer.Rate, nettingPostSource.Rate);

                    // Without a template, the beneficiary, standard payment method, shared
                    // charges, and the debit account as disbursement account are filled in.
                    if (!isTemplateUsed)
                    {
                        intTransfer.THPBeneficiaryCode = transferExternal.THPPayeeCode;
                        intTransfer.MethodOfPayment = Raldevio.Universe.Payment.WorkFlow.TransferManagement.InternationalMethodOfPayment.Standard;
                        intTransfer.DisbursementFlag = InternationalAllocationOfCharges.IntChgMode_IssuerAndBeneficiary;
                        intTransfer.DisbursementAccount = transfer.DebitAccount;
                        intTransfer.DisbursementAccountID = transfer.DebitAccountID;
                    }

                    break;
            }

            return true;
        }

        /// <summary>
        /// Copies the ten ZU_ values when the source is a BaseEntityUdf, using the same template
        /// precedence as the other string fields. Other sources leave them untouched.
        /// </summary>
        private static void InitializeUDF(
            [NotNull] IPaymentTrnPostSource sourceTransaction, 
            [NotNull] IPaymentBaseEntity transfer, 
            bool isTemplateUsed)
        {
            var udfEntity = sourceTransaction as BaseEntityUdf;

            if (udfEntity != null)
            {
                transfer.ZU_01 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_01, udfEntity.ZU_01);
                transfer.ZU_02 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_02, udfEntity.ZU_02);
                transfer.ZU_03 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_03, udfEntity.ZU_03);
                transfer.ZU_04 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_04, udfEntity.ZU_04);
                transfer.ZU_05 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_05, udfEntity.ZU_05);
                transfer.ZU_06 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_06, udfEntity.ZU_06);
                transfer.ZU_07 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_07, udfEntity.ZU_07);
                transfer.ZU_08 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_08, udfEntity.ZU_08);
                transfer.ZU_09 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_09, udfEntity.ZU_09);
                transfer.ZU_10 = GetStringPropertyIfExists(isTemplateUsed, transfer.ZU_10, udfEntity.ZU_10);
            }
        }

        /// <summary>
        /// Looks up a template code for the category, transaction code, and debit account's company
        /// and branch. The debit account is assigned first, before the lookup reads the transfer's
        /// debit-account company and branch codes. Only the two treasury categories have a template
        /// branch, so any other category returns false even when a code is found.
        /// </summary>
        private bool TrySetTransferDefaultsByTemplate(IPaymentBaseEntity transfer, string trnCode, string debitAccount)
        {
            transfer.DebitAccount = debitAccount;
            string templateCode = null;

            var transactionCatergory = transfer.TransactionCategory;
            bool isTemplateCodeFound = TransferModelLinkManager.Instance.TryGetTemplateCode(
                transactionCatergory,
                trnCode,
                transfer.DebitAccountCompanyCode,
                transfer.DebitAccountBranchCode,
                debitAccount,
                out templateCode);

            if (isTemplateCodeFound)
            {
                switch (transactionCatergory)
                {
                    case TransactionCategories.DomesticTreasuryTransfer:
                        var manager = new DomesticTreasuryTemplateManager();
                        var domesticTemplateFilter = new DomesticTreasuryTemplateFilter();

                        domesticTemplateFilter.AddExpression(domesticTemplateFilter.TemplateCodeFilter == templateCode);
                        manager.Load(domesticTemplateFilter);

                        // The template is loaded by its code, then fetched from the manager; when
                        // it is missing, false is returned and no defaults are applied.
                        var domesticTemplate = manager.GetInstance(templateCode, true);
                        if (domesticTemplate != null)
                        {
                            var domesticTransfer = transfer as DomesticTreasuryTransfer;
                            domesticTemplate.InitializeTransfer(domesticTransfer);

                            return true;
                        }

                        return false;
                    case TransactionCategories.InternationalTreasuryTransfer:
                        var intManager = new InternationalTreasuryTemplateManager();
                        var internationalTemplateFilter = new InternationalTreasuryTemplateFilter();

                        internationalTemplateFilter.AddExpression(internationalTemplateFilter.TemplateCodeFilter == templateCode);
                        intManager.Load(internationalTemplateFilter);

                        var internationalTemplate = intManager.GetInstance(templateCode, true);
                        if (internationalTemplate != null)
                        {
                            var internationalTransfer = transfer as InternationalTreasuryTransfer;
                            internationalTemplate.InitializeTransfer(internationalTransfer);

                            return true;
                        }

                        return false;
                }
            }

            return false;
        }

        /// <summary>
        /// Maps a category to a new manager and filter, then loads the manager with a key filter of
        /// "-1" before it is used to create instances. Any unlisted category, including None,
        /// returns null without loading.
        /// </summary>
        private static IBasePaymentEntityManager GetEntityManager(
            TransactionCategories trnType)
        {
            IBasePaymentEntityManager result = null;
            PaymentFilter filter;

            switch (trnType)
            {
                case TransactionCategories.PaymentsOrder:
                    result = new Raldevio.Universe.Payment.WorkFlow.TransferManagement.PaymentOrderManager();
                    filter = new Raldevio.Universe.Payment.WorkFlow.TransferManagement.PaymentOrderFilter();
                    break;

                case TransactionCategories.DomesticTransfer:
                    result = new DomesticTransferManager();
                    filter = new DomesticTransferFilter();
                    break;

                case TransactionCategories.DomesticTreasuryTransfer:
                    result = new DomesticTreasuryTransferManager();
                    filter = new DomesticTreasuryTransferFilter();
                    break;

                case TransactionCategories.InternationalTransfer:
                    result = new InternationalTransferManager();
                    filter = new InternationalTransferFilter();
                    break;

                case TransactionCategories.InternationalTreasuryTransfer:
                    result = new InternationalTreasuryTransferManager();
                    filter = new InternationalTreasuryTransferFilter();
                    break;
                default:
                    return result;
            }

            filter.AddExpression(filter.KeyFilter == "-1");
            result.Load(filter);

            return result;
        }

        /// <summary>
        /// Replaces entityManager on each call; a null manager gives a null entity, which callers
        /// treat as failure.
        /// </summary>
        private IPaymentBaseEntity GetTransactionEntity(TransactionCategories transactionType)
        {
            this.entityManager = GetEntityManager(transactionType);

            if (this.entityManager == null)
            {
                return null;
            }

            return this.entityManager.GetNewInstance() as IPaymentBaseEntity;
        }

        /// <summary>
        /// Uses entityManager, so GetTransactionEntity must have run first. The changes are written
        /// in the current database transaction.
        /// </summary>
        private void SaveEntity(IPaymentBaseEntity transfer)
        {
            this.entityManager.SaveInstanceChangesToDataSet(transfer as BaseEntity);
            this.entityManager.SaveAllChangesToDB(DataSetHelperUpdateMode.UseCurrentTransaction);
        }

        /// <summary>
        /// Starts a transaction only if none is open and commits or rolls back only the one it
        /// started, so a caller's transaction is left to the caller.
        /// </summary>
        private void SaveEntityToDB(IPaymentBaseEntity transfer)
        {
            var internalTransaction = Database.Instance.CurrentTransaction != null;

            if (!internalTransaction)
            {
                Database.Instance.BeginNewTransaction();
            }

            try
            {
                // The sealing key is generated before the save, so it is stored with the entity.
                transfer.Sealing_Key = SealingKeyService.Generate(transfer as ISealingKey);
                this.SaveEntity(transfer);

                if (!internalTransaction && Database.Instance.CurrentTransaction != null)
                {
                    Database.Instance.CommitTransaction();
                }
            }
            catch (Exception e)
            {
                if (!internalTransaction && Database.Instance.CurrentTransaction != null)
                {
                    Database.Instance.RollbackTransaction();
                }

                // Any failure is rethrown as a new Exception whose message includes the original
                // message and stack trace, with the original as inner exception.
                throw new Exception(e.Message + Environment.NewLine + e.StackTrace, e);
            }
        }

        /// <summary>
        /// Unknown transaction codes map to None, which later yields no entity manager.
        /// </summary>
        private TransactionCategories GetTransactionCategory([NotNull] string transactionCode)
        {
            TransactionCode transactionCodeObj = TransactionCodeManager.Instance.GetInstance(transactionCode, true);

            if (transactionCodeObj == null)
            {
                return TransactionCategories.None;
            }

            return transactionCodeObj.TransactionType;
        }

        /// <summary>
        /// Only categories that IsTreasuryTransaction accepts can be posted from cash.
        /// </summary>
        private static bool IsCashDataReadyForPost(TransactionCategories transactionType)
        {
            if (!IsTreasuryTransaction(transactionType))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the source value unless a template is used and the value is 0. With a template
        /// amount of 150, a source of 0 keeps 150, and a source of 200 gives 200.
        /// </summary>
        private static decimal GetPropertyIfExists(bool isPropertyExist, decimal prop, decimal value)
        {
            if (!isPropertyExist || value != 0)
            {
                return value;
            }

            return prop;
        }

        /// <summary>
        /// Same rule for strings: with a template, a null or empty source value keeps the
        /// template's value; without a template, the source value is returned as is, even if empty.
        /// </summary>
        private static string GetStringPropertyIfExists(bool isPropertyExist, string prop, string value)
        {
            if (!isPropertyExist || !string.IsNullOrEmpty(value))
            {
                return value;
            }

            return prop;
        }

        /// <summary>
        /// A non-zero ID is returned as given. For 0, the bank account manager's default ID for the
        /// code is used, and if none is found the result stays 0.
        /// </summary>
        private static int GetAccountID(string accCode, int accID)
        {
            var accountId = accID;

            if (accID == 0)
            {
                AccountIDNotFoundReason reason;
                var defaultAccountID =
                    AccountIDManagerBank.Instance.GetDefaultAccountID(accCode, out reason);

                if (defaultAccountID != null)
                {
                    accountId = defaultAccountID.DefaultItem.ItemID;
                }
            }

            return accountId;
        }
    }
}
