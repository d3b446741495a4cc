/*
 * Generic base for payment entity managers, layered on BaseTransferEntityManager. It adds lookup
 * by reference: it searches the already loaded data, and on a miss it loads from the database with
 * the same filter and searches again. The public entry runs this under the write lock. It also
 * keeps an occasional third-party beneficiary entity in step with its transfer. On save to the
 * data set, that entity is deleted when the transfer's flag is off, then saved. On delete, the
 * removed instance is kept in entityWithOccasionalTHP so that a later DoSaveAllChangesToDB can
 * push its beneficiary changes before the base writes the payments. The nested
 * PaymentEntityAccessor reads the PAYMENT row's columns into typed values and small composite
 * objects.
 */
using System;
using System.Data;
using System.Linq;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    #region PaymentEntityManager Class

    /// <summary>
    /// Class Of type EntityManager of Payments.
    /// </summary>
    public class PaymentEntityManager<TEntity, TDataSet, TFilter, TAccessor> : BaseTransferEntityManager<TEntity, TDataSet, TFilter, TAccessor>, IBasePaymentEntityManager, IBaseBaseEntityManager<TEntity, TFilter, int, TAccessor>
        where TFilter : PaymentFilter, new()
        where TDataSet : DataSet, new()
        where TEntity : BaseBaseEntityUdf, IBaseTransferEntity, new()
        where TAccessor : BaseEntityManagerReadOnly<TEntity, TDataSet, int, TFilter, TAccessor>.Accessor, new()
    {
        #region Methods

        #region Protected

        /// <summary>
        /// Does the get entity by reference.
        /// </summary>
        /// <param name="reference">The reference.</param>
        /// <param name="entity">The entity.</param>
        /// <returns>System.Int32.</returns>
        protected int DoGetEntityByReference(string reference, out BaseEntity entity)
        {
            // A fresh filter per call holding one equality expression on the reference. The same
            // filter drives both the in-memory search and the database load.
            var lTransferFilter = new TFilter();
            lTransferFilter.AddExpression(lTransferFilter.ReferenceFilter == reference);

            // If the search result is not a PaymentEntityAccessor, the cast gives null and the
            // method returns 0 with entity null.
            var lResult = SearchLoaded(lTransferFilter) as PaymentEntityAccessor;
            // The out parameter is set before any return; it stays null unless a match is found
            // below.
            entity = null;

            if (lResult == null)
                return 0;

            // Count is the number of loaded rows matching the reference; more than one is
            // possible, and the caller gets that count back.
            var lCount = lResult.Count;

            // On a hit, entity is the accessor's current item, and the database is not queried.
            if (lCount > 0)
                entity = lResult.Current;
            else
            {
                // Cache miss path: rows matching the reference are loaded from the database and
                // the in-memory search is repeated. Example: a reference not yet loaded gives a
                // count of 0 first. Load brings in one row, the second search counts 1, entity is
                // set and 1 is returned. If the database has none either, 0 and null are returned.
                Load(lTransferFilter);
                lResult = SearchLoaded(lTransferFilter) as PaymentEntityAccessor;

                if (lResult != null)
                {
                    lCount = lResult.Count;

                    if (lCount > 0)
                        entity = lResult.Current;
                }
            }

            // The count comes from whichever search ran last, so 0 means not found in memory or in
            // the database.
            return lCount;
        }
        #endregion Protected

        #region IBasePayementEntityManager Members

        /// <summary>
        /// Gets EntityByReference.
        /// </summary>
        /// <param name="reference"></param>
        /// <param name="entity"></param>
        /// <returns></returns>
        int IBasePaymentEntityManager.GetEntityByReference(string reference, out BaseEntity entity)
        {
            // Explicit interface entry point; callers holding only IBasePaymentEntityManager reach
            // the lookup through here.
            int lResult;
            // A write lock rather than a read lock, because the lookup can call Load, which
            // changes the manager's loaded data. The lock is released by the using block even if
            // the lookup throws.
            using (RWLock.WaitToWrite())
            {
                lResult = DoGetEntityByReference(reference, out entity);
            }
            return lResult;
        }

        #endregion IBasePaymentEntityManager Members



        /// <summary>
        /// Removes instance from the entity manager.
        /// </summary>
        /// <param name="pkValue"></param>
        protected override void DoDeleteInstance(int pkValue)
        {
            // The instance is fetched before the base removes it, since afterwards it can no
            // longer be looked up by key. The cast leaves the field null for instances that are
            // not PaymentExternalBaseEntity. The field is overwritten on every delete, so only the
            // most recently deleted instance is kept for DoSaveOccasionalBenefisiaryChangesToDB.
            entityWithOccasionalTHP = GetInstance(pkValue, true) as PaymentExternalBaseEntity<TEntity>;

            base.DoDeleteInstance(pkValue);
        }
        /// <summary>
        /// Saves the occasional benefisiary instance changes to data set.
        /// </summary>
        /// <param name="transfer">The transfer.</param>
        private void DoSaveOccasionalBenefisiaryInstanceChangesToDataSet(ITransferWithOccasionalBeneficiary transfer)
        {
            // Called only from DoSaveInstanceChangesToDataSet, which already passes a non-null
            // transfer; the check keeps this helper from dereferencing null on its own.
            if (transfer != null)
            {
                // When the transfer no longer flags an occasional beneficiary, the attached
                // beneficiary entity is deleted first. The save that follows then records that
                // removal in the data set instead of the stale entity.
                if (transfer.BeneficiaryTHPOccasionalFlag == false)
                    transfer.DeleteOccasionalBeneficiaryEntity();

                // Runs whether or not the flag is set, so both an updated beneficiary and a
                // deleted one reach the data set.
                transfer.SaveOccasionalBeneficiaryEntityToDataSet();
            }
        }

        /// <summary>
        /// Saves the occasional benefisiary changes to DB.
        /// </summary>
        /// <param name="updateMode">The update mode.</param>
        /// <param name="updateOnlyRecordsModifiedInCallingThread">if set to <c>true</c> [update only records modified in calling thread].</param>
        /// <param name="updateTarget">The update target.</param>
        /// <param name="transactionMode">The transaction mode.</param>
        private void DoSaveOccasionalBenefisiaryChangesToDB(DataSetHelperUpdateMode updateMode, bool updateOnlyRecordsModifiedInCallingThread, DataSetUpdateTarget updateTarget, EntityManagerManagerTransactionMode transactionMode)
        {
            // Depends on the field set in DoDeleteInstance. If nothing was deleted, or the deleted
            // instance does not implement ITransferWithOccasionalBeneficiary, the cast gives null
            // and no beneficiary changes are written.
            var lTransferWithOccasionalBeneficiary = entityWithOccasionalTHP as ITransferWithOccasionalBeneficiary;
            if (lTransferWithOccasionalBeneficiary != null)
                lTransferWithOccasionalBeneficiary.SaveOccasionalBeneficiaryEntityToDB(updateMode, updateOnlyRecordsModifiedInCallingThread, updateTarget, transactionMode);
        }

        protected override void DoSaveInstanceChangesToDataSet(TEntity instance)
        {
            // Only transfers implementing ITransferWithOccasionalBeneficiary have a beneficiary to
            // save; other entity types go straight to the base save.
            var lTransferInstance = instance as ITransferWithOccasionalBeneficiary;
            if (lTransferInstance != null)
                DoSaveOccasionalBenefisiaryInstanceChangesToDataSet(lTransferInstance);

            // The base writes the transfer's own row after its beneficiary has been handled.
            base.DoSaveInstanceChangesToDataSet(instance);
        }
		/// <summary>
		/// Order matters here: the occasional beneficiary of the last deleted instance is written
		/// to the database before the base writes all payment changes.
		/// </summary>
		protected override void DoSaveAllChangesToDB(DataSetHelperUpdateMode updateMode, bool updateOnlyRecordsModifiedInCallingThread, DataSetUpdateTarget updateTarget, EntityManagerManagerTransactionMode transactionMode)
        {
            DoSaveOccasionalBenefisiaryChangesToDB(updateMode, updateOnlyRecordsModifiedInCallingThread, updateTarget, transactionMode);
            base.DoSaveAllChangesToDB(updateMode, updateOnlyRecordsModifiedInCallingThread, updateTarget, transactionMode);
        }

        /// <summary>
        /// Searches the loaded entities.
        /// </summary>
        /// <param name="filter">The filter.</param>
        /// <returns></returns>
        TAccessor IBaseBaseEntityManager<TEntity, TFilter, int, TAccessor>.SearchLoaded(TFilter filter)
        {
            // Explicit interface implementation that forwards to the class's own SearchLoaded, so
            // the interface and direct callers get the same accessor.
            return SearchLoaded(filter);
        }

        #endregion Methods

        #region PaymentEntityAccessor Class



        /// <summary>
        /// Payment Entity Accessor Class.
        /// </summary>
        public class PaymentEntityAccessor : Accessor
        {
            /// <summary>
            /// Gets TransactionCode.
            /// </summary>
            /// <returns></returns>
            public string GetTransactionCode()
            {
                // Every getter in this accessor reads the PAYMENT row that is current, so results
                // change as the accessor moves between rows.
                return Database.GetStringValue(CurrRow["TRANSACTION_CODE"]);
            }

            /// <summary>
            /// Gets TransactionNumber.
            /// </summary>
            /// <returns></returns>
            public string GetTransactionNumber()
            {
                return Database.GetStringValue(CurrRow["PAYMENT_CODE"]);
            }

            /// <summary>
            /// Gets Reference.
            /// </summary>
            /// <returns></returns>
            public string GetReference()
            {
                return Database.GetStringValue(CurrRow["REFERENCE"]);
            }

            /// <summary>
            /// Gets LinkNumber.
            /// </summary>
            /// <returns></returns>
            public string GetLinkNumber()
            {
                return Database.GetStringValue(CurrRow["LINK_NUMBER"]);
            }

            /// <summary>
            /// Gets TransferStatus.
            /// </summary>
            /// <returns></returns>
            public TransferStatus GetStatus()
            {
                // The 16-bit STATUS value is cast directly to TransferStatus with no range check.
                return (TransferStatus)Database.GetInt16Value(CurrRow["STATUS"]);
            }

            /// <summary>
            /// Gets ApplicantCode.
            /// </summary>
            /// <returns></returns>
            public string GetApplicantCode()
            {
                // Parent-row BENEFICIARY_CMP; the commercial accessor's GetApplicantCodeCom reads
                // the same column name from its child row.
                return Database.GetStringValue(CurrRow["BENEFICIARY_CMP"]);
            }

            /// <summary>
            /// Gets PayerCode.
            /// </summary>
            /// <returns></returns>
            public string GetPayerCode()
            {
                return Database.GetStringValue(CurrRow["CMP_CODE"]);
            }

            /// <summary>
            /// Gets DebitAccount.
            /// </summary>
            /// <returns></returns>
            public string GetDebitAccount()
            {
                return Database.GetStringValue(CurrRow["ACC_CODE"]);
            }

            /// <summary>
            /// Gets DebitAccountID.
            /// </summary>
            /// <returns></returns>
            public long GetDebitAccountID()
            {
                // Read as a 64-bit value, matching the long return type.
                return Database.GetInt64Value(CurrRow["R_ACCOUNT_ID"]);
            }

            /// <summary>
            /// Gets THPBeneficiaryCode.
            /// </summary>
            /// <returns></returns>
            public string GetTHPBeneficiaryCode()
            {
                return Database.GetStringValue(CurrRow["BENEFICIARY_CLIENT"]);
            }

            /// <summary>
            /// Gets THPPayeeCode.
            /// </summary>
            /// <returns></returns>
            public string GetTHPPayeeCode()
            {
                return Database.GetStringValue(CurrRow["CLIENT_CODE"]);
            }

            /// <summary>
            /// Gets THPPayeeCurrencyCode.
            /// </summary>
            /// <returns></returns>
            public string GetTHPPayeeCurrencyCode()
            {
                return Database.GetStringValue(CurrRow["CLIENT_BANK_CUR"]);
            }

            /// <summary>
            /// Gets THPPayeeAccountID.
            /// </summary>
            /// <returns></returns>
            public long GetTHPPayeeAccountID()
            {
                // Read as a 64-bit value, matching the long return type.
                return Database.GetInt64Value(CurrRow["R_CLIENT_BANK_ID"]);
            }

            /// <summary>
            /// Gets CMPBeneficiaryCode.
            /// </summary>
            /// <returns></returns>
            public string GetCmpBeneficiaryCode()
            {
                return Database.GetStringValue(CurrRow["BEN_CASH_CMP"]);
            }

            /// <summary>
            /// Gets CMPPayeeCode.
            /// </summary>
            /// <returns></returns>
            public string GetCmpPayeeCode()
            {
                return Database.GetStringValue(CurrRow["CASH_CMP"]);
            }

            /// <summary>
            /// Gets CMPPayeeAccount.
            /// </summary>
            /// <returns></returns>
            public string GetCmpPayeeAccount()
            {
                return Database.GetStringValue(CurrRow["CASH_ACC"]);
            }

            /// <summary>
            /// Gets CMPPayeeAccountID.
            /// </summary>
            /// <returns></returns>
            public int GetCmpPayeeAccountID()
            {
                // Unlike the other account IDs here, this one is read and returned as a 32-bit
                // int.
                return Database.GetInt32Value(CurrRow["R_CASH_ACCOUNT_ID"]);
            }

            /// <summary>
            /// Gets CurrencyCode.
            /// </summary>
            /// <returns></returns>
            public string GetCurrencyCode()
            {
                return Database.GetStringValue(CurrRow["CUR_CODE"]);
            }

            /// <summary>
            /// Gets TransferAmount.
            /// </summary>
            /// <returns></returns>
            public decimal GetTransactionAmount()
            {
                return Database.GetDecimalValue(CurrRow["AMOUNT"]);
            }

            /// <summary>
            /// Gets TransferDate.
            /// </summary>
            /// <returns></returns>
            public DateTime GetTransactionDate()
            {
                return Database.GetDateTimeValue(CurrRow["BOOK_DATE"]);
            }

            /// <summary>
            /// Gets ValueDate.
            /// </summary>
            /// <returns></returns>
            public DateTime GetValueDate()
            {
                // SELL_BY_DATE on the parent row; the commercial accessor's GetValueDateCom reads
                // the child row's column of the same name.
                return Database.GetDateTimeValue(CurrRow["SELL_BY_DATE"]);
            }

            /// <summary>
            /// Gets BudgetCode.
            /// </summary>
            /// <returns></returns>
            public string GetBudgetCode()
            {
                return Database.GetStringValue(CurrRow["BUDGET_CODE"]);
            }

            /// <summary>
            /// Gets Purpose.
            /// </summary>
            /// <returns></returns>
            public PurposeType GetPurpose()
            {
                return (PurposeType)Database.GetInt16Value(CurrRow["AIM"]);
            }

            /// <summary>
            /// Get the Reason of this BankTransfer.
            /// </summary>
            /// <returns></returns>
            public StringLines4 GetReasons()
            {
                // Builds a new StringLines4 on each call from four separate columns, one per line;
                // changing the returned object does not touch the row.
                StringLines4 lResult = new StringLines4();
                lResult.Line1 = Database.GetStringValue(CurrRow["PURPOSE_LINE1"]);
                lResult.Line2 = Database.GetStringValue(CurrRow["PURPOSE_LINE2"]);
                lResult.Line3 = Database.GetStringValue(CurrRow["PURPOSE_LINE3"]);
                lResult.Line4 = Database.GetStringValue(CurrRow["PURPOSE_LINE4"]);
                return lResult;
            }

            /// <summary>
            /// Gets DisbursementAccount.
            /// </summary>
            /// <returns></returns>
            public string GetDisbursementAccount()
            {
                return Database.GetStringValue(CurrRow["CHARGE_ACC"]);
            }

            /// <summary>
            /// Gets FreeText.
            /// </summary>
            /// <returns></returns>
            public StringLines2 GetFreeText()
            {
                // Same pattern as GetReasons, with two lines taken from VARIOUS_LINE1 and
                // VARIOUS_LINE2.
                StringLines2 lResult = new StringLines2();
                lResult.Line1 = Database.GetStringValue(CurrRow["VARIOUS_LINE1"]);
                lResult.Line2 = Database.GetStringValue(CurrRow["VARIOUS_LINE2"]);
                return lResult;
            }

            /// <summary>
            /// Gets Creation.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetCreation()
            {
                // Each back-office step (creation, update, validation, permission, preparation,
                // delivery) uses a DATE column and a USER_ID column with the same prefix. The user
                // ID goes through the nullable reader, while the date uses the plain one.
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["CREATION_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["CREATION_USER_ID"]);
                return lResult;
            }

            /// <summary>
            /// Gets Update.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetUpdate()
            {
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["UPDATE_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["UPDATE_USER_ID"]);
                return lResult;
            }
            /// <summary>
            /// Gets Validation.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetValidation()
            {
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["VALIDATION_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["VALIDATION_USER_ID"]);
                return lResult;
            }

            /// <summary>
            /// Gets Permission.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetPermission()
            {
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["PERMISSION_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["PERMISSION_USER_ID"]);
                return lResult;
            }

            /// <summary>
            /// Gets Preparation.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetPreparation()
            {
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["PREPARATION_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["PREPARATION_USER_ID"]);
                return lResult;
            }

            /// <summary>
            /// Gets Delivery.
            /// </summary>
            /// <returns></returns>
            public BackOfficeEntity GetDelivery()
            {
                BackOfficeEntity lResult = new BackOfficeEntity();
                lResult.Date = Database.GetDateTimeValue(CurrRow["DELIVERY_DATE"]);
                lResult.UserID = Database.GetInt32ValueNullable(CurrRow["DELIVERY_USER_ID"]);
                return lResult;
            }

            /// <summary>
            /// Gets Source.
            /// </summary>
            /// <returns></returns>
            public TransferSource GetSource()
            {
                TransferSource lResult = new TransferSource();
                // ORIGIN is read as a short and widened to int before the enum cast; ORIGIN_TEXT
                // is kept beside it in the same TransferSource.
                lResult.Type = (TransferSourceType)(int)Database.GetInt16Value(CurrRow["ORIGIN"]);
                lResult.Text = Database.GetStringValue(CurrRow["ORIGIN_TEXT"]);
                return lResult;
            }

            /// <summary>
            /// Gets TicketFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetTicketFlag()
            {
                return Database.GetBooleanValue(CurrRow["TICKET_FLAG"]);
            }

            /// <summary>
            /// Gets SigninDate.
            /// </summary>
            /// <returns></returns>
            public DateTime GetSigningDate()
            {
                return Database.GetDateTimeValue(CurrRow["SIGNING_DATE"]);
            }

            /// <summary>
            /// Gets SendingDate.
            /// </summary>
            /// <returns></returns>
            public DateTime GetSendingDate()
            {
                return Database.GetDateTimeValue(CurrRow["SENDING_DATE"]);
            }

            /// <summary>
            /// Gets PaymentDate.
            /// </summary>
            /// <returns></returns>
            public DateTime PaymentDate()
            {
                return Database.GetDateTimeValue(CurrRow["PAYMENT_DATE"]);
            }

            /// <summary>
            /// Gets CountryCode.
            /// </summary>
            /// <returns></returns>
            public string GetCountryCode()
            {
                return Database.GetStringValue(CurrRow["COUNTRY_CODE"]);
            }

            /// <summary>
            /// Gets EconomicCode.
            /// </summary>
            /// <returns></returns>
            public string GetEconomicCode()
            {
                return Database.GetStringValue(CurrRow["ECO_CODE"]);
            }

            /// <summary>
            /// Gets SiteNumber.
            /// </summary>
            /// <returns></returns>
            public short GetSiteNumber()
            {
                return Database.GetInt16Value(CurrRow["SITE_NUMBER"]);
            }

            /// <summary>
            /// Gets TransactionCategory.
            /// </summary>
            /// <returns></returns>
            public TransactionCategories GetTransactionCategory()
            {
                // TYPE is the column that CommercialTransferManager filters on when it fills its
                // data set, so every row it loads returns CommercialPayments here.
                return (TransactionCategories)Database.GetInt16Value(CurrRow["TYPE"]);
            }

            /// <summary>
            /// Gets RemittanceNumber.
            /// </summary>
            /// <returns></returns>
            public string GetRemittanceNumber()
            {
                // DEPOSIT_CODE and DEP_SITE_NUMBER (below) are read independently; neither getter
                // checks the other.
                return Database.GetStringValue(CurrRow["DEPOSIT_CODE"]);
            }

            /// <summary>
            /// Gets RemittanceSiteNumber.
            /// </summary>
            /// <returns></returns>
            public short GetRemittanceSiteNumber()
            {
                return Database.GetInt16Value(CurrRow["DEP_SITE_NUMBER"]);
            }

            /// <summary>
            /// Gets ProfileInfo.
            /// </summary>
            /// <returns></returns>
            public PaymentProfileInfo GetProfileInfo()
            {
                // Builds a PaymentProfileInfo from five PAYMENT columns. The three code columns
                // are each read as 16-bit values into the type fields.
                PaymentProfileInfo lResult = new PaymentProfileInfo();
                lResult.AdjustFlag = Database.GetBooleanValue(CurrRow["ADJUST_FLAG"]);
                lResult.FormatType = Database.GetInt16Value(CurrRow["FORMAT_CODE"]);
                lResult.RegimeType = Database.GetInt16Value(CurrRow["REGIME_CODE"]);
                lResult.ProtocolType = Database.GetInt16Value(CurrRow["PROTOCOL_CODE"]);
                lResult.Correspondence = Database.GetStringValue(CurrRow["CORRESPONDENCE"]);
                return lResult;
            }

            /// <summary>
            /// Gets CashFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetCashFlag()
            {
                return Database.GetBooleanValue(CurrRow["CASH_FLAG"]);
            }

            /// <summary>
            /// Gets THPOccasionalFlag.
            /// </summary>
            /// <returns></returns>
            public bool GetTHPOccasionalFlag()
            {
                // THP_EXTRA_FLAG on the PAYMENT row, separate from BEN_THP_EXTRA_FLAG on the
                // commercial child row.
                return Database.GetBooleanValue(CurrRow["THP_EXTRA_FLAG"]);
            }

            /// <summary>
            /// Gets Rank.
            /// </summary>
            /// <returns></returns>
            public short GetRank()
            {
                return Database.GetInt16Value(CurrRow["RANK"]);
            }

            /// <summary>
            /// Gets PaymentID.
            /// </summary>
            /// <returns></returns>
            public int GetPaymentID()
            {
                // PAYMENT_ID, read as a 32-bit value; its int type matches the manager's int key
                // type argument.
                return Database.GetInt32Value(CurrRow["PAYMENT_ID"]);
            }
        }

        #endregion PaymentEntityAccessor Class

    }
    #endregion PaymentEntityManager Class

}
