/*
 * Base validation for payment transfers, plus a typed variant. PaymentBaseValidator registers
 * rules for debit-account company, transaction code and value date. It picks status and format
 * validators from a factory and caches each until the transfer's transaction category changes, or,
 * for format, until the setup profile's format type changes. TypedPaymentBaseValidator adds a
 * check that a transfer whose applicant is its own company is issued from the debit account's
 * branch. That check is offered both as a static predicate and as a rule that records the error.
 */
using System;
using System.Collections.Generic;

using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    public class PaymentBaseValidator<T> : BaseTransferValidator<T>
        where T : class, IPaymentBaseEntity, IPropertyValideatedEntity
    {
        /// <summary>
        /// Cache keys: the format type and categories that the current format and status validators
        /// were built for.
        /// </summary>
        private int formatType;
        private TransactionCategories transactionCategoryForStatusValidator;
        private TransactionCategories transactionCategoryForFormatValidator;

        public PaymentBaseValidator()
        {
            AddValidationRule((Int16)ValidationRulePriority.Normal, PayerDebitAccountIDCompanyCodesValidate);
            AddValidationRule((Int16)ValidationRulePriority.Normal, TransactionCodeValidate);
            AddValidationRule((Int16)ValidationRulePriority.InDependent, ValueDateValidate);
        }


        public override IBaseCustomValidator GetStatusValidator(object transfer)
        {
            T item = transfer as T;
            // A transfer of another type skips the factory and falls through to the base with
            // whatever validator is cached.
            if (item != null &&
                transactionCategoryForStatusValidator != item.TransactionCategory)
            {
                transactionCategoryForStatusValidator = item.TransactionCategory;
                statusValidator = PaymentCustomValidatorFactory.Instanstance.CreateStatusValidator(item.TransactionCategory);
            }
            return base.GetStatusValidator(transfer);
        }

        public override IBaseCustomValidator GetFormatValidator(object transfer)
        {
            T item = transfer as T;
            if (item != null)
            {
                // No setup profile counts as format type 0, so a transfer without a profile shares
                // a format validator with one whose profile has format type 0.
                int currentFormatType =
                    item.SetupProfileInfo == null
                        ? 0
                        : item.SetupProfileInfo.FormatType;
                // Example: two transfers of the same category with format types 0 and then 2
                // rebuild the validator on the second call, and a third with type 2 reuses it.
                if (transactionCategoryForFormatValidator != item.TransactionCategory ||
                    formatType != currentFormatType)
                {
                    transactionCategoryForFormatValidator = item.TransactionCategory;
                    formatType = currentFormatType;
                    formatValidator = PaymentCustomValidatorFactory.Instanstance.CreateFormatValidator(item.TransactionCategory, formatType);
                }
            }
            return base.GetFormatValidator(transfer);
        }

        [ValidatedProperty("DebitAccount"), ValidatedProperty("CompanyCode")]
        protected EntityValidationStatus PayerDebitAccountIDCompanyCodesValidate(EntityChangeType changeType)
        {
            T elem = Entity;
            // Skipped when no company code is set or no debit account entity is loaded. Otherwise
            // the account's company must match ordinally, and both fields get the same error.
            if (!string.IsNullOrEmpty(elem.CompanyCode) && Entity.DebitAccountEntity != null)
	        {
		        if (string.CompareOrdinal(Entity.DebitAccountCompanyCode, Entity.CompanyCode) != 0)
		        {
			        AddError("CompanyCode", (Int32) ValidationCode.TlxRejectInvalidCompany,
                             SR.Reject_Desc_AccountNotCorrespodentToCompany);
			        AddError("DebitAccount", (Int32) ValidationCode.TlxRejectInvalidCompany,
                             SR.Reject_Desc_AccountNotCorrespodentToCompany);
			        return EntityValidationStatus.Error;
		        }
	        }
	        return EntityValidationStatus.InProcess;
        }

        [ValidatedProperty("ValueDate"),
        ValidatedProperty("TransactionDate"),
        ValidatedProperty("CurrencyCode")]
        protected EntityValidationStatus ValueDateValidate(EntityChangeType changeType)
        {
            DateTime boundaryDate = new DateTime(1999, 1, 1);
            // A EUR transfer fails if its transaction date or value date lies strictly between the
            // database null default and the boundary date. A date equal to the null default counts
            // as unset and passes.
            if (!string.IsNullOrEmpty(Entity.CurrencyCode) && 
                CurrencyManager.Instance.IsEUR(Entity.CurrencyCode) &&
                ((DateTime.Compare(Entity.TransactionDate, boundaryDate) < 0 &&
                DateTime.Compare(Entity.TransactionDate, Database.DATETIME_DEF_VALUE_FOR_DBNULL) > 0) ||
                (DateTime.Compare(Entity.ValueDate, boundaryDate) < 0 &&
                DateTime.Compare(Entity.ValueDate, Database.DATETIME_DEF_VALUE_FOR_DBNULL) > 0)))
            {
                List<EntityValidationErrorInfo> err = new List<EntityValidationErrorInfo>();
                err.Add(new EntityValidationErrorInfo("CurrencyCode", (Int32)ValidationCode.PaymentDateInvalidCurrency, string.Empty, EntityValidationStatus.Error));
                err.Add(new EntityValidationErrorInfo("TransactionDate", (Int32)ValidationCode.PaymentDateInvalidCurrency, string.Empty, EntityValidationStatus.Error));
                // Errors are set on the entity directly through SetErrors rather than AddError.
                // They go on CurrencyCode and TransactionDate even when only ValueDate is out of
                // range.
                Entity.SetErrors(err);
                return EntityValidationStatus.Error;
            }
            return EntityValidationStatus.InProcess;
        }

        [ValidatedProperty("TransactionCode"), ValidatedProperty("TransactionCategory")]
        protected EntityValidationStatus TransactionCodeValidate(EntityChangeType changeType)
        {
            return TrxCodeValidate(Entity.TransactionCode, Entity.TransactionCategory, "TransactionCode");
        }

        /// <summary>
        /// Derived validators can override this to return a different ceiling. By default it is
        /// LimitConst.MaxAmount.
        /// </summary>
        protected virtual decimal GetAmountMaxValue()
        {
            return LimitConst.MaxAmount;
        }
    }

    public class TypedPaymentBaseValidator<T> : PaymentBaseValidator<T>
        where T : class, ITypedPaymentBaseEntity
    {
        public TypedPaymentBaseValidator()
        {
        }

        /// <summary>
        /// Static, so it can check a transfer without a validator instance. A null transfer passes.
        /// It fails only when the applicant and company codes are equal, an issuing branch is
        /// given, and that branch differs ordinally from the debit account's branch. Example:
        /// applicant C1, company C1, issuing branch B1 and debit branch B2 give false.
        /// </summary>
        internal static bool DebitAccountIDIssuingBranchValidation(T transfer)
        {
            if (transfer != null &&
                    transfer.ApplicantCode == transfer.CompanyCode && 
                    !String.IsNullOrEmpty(transfer.IssuingBranch) &&
                    String.CompareOrdinal(transfer.IssuingBranch, transfer.DebitAccountBranchCode) != 0)
            {
                return false;
            }
            return true;
        }

        [ValidatedProperty("DebitAccount"),
        ValidatedProperty("CompanyCode"),
        ValidatedProperty("ApplicantCode"),
        ValidatedProperty("IssuingBranch")]
        protected EntityValidationStatus DebitAccountIDIssuingBranchValidation(EntityChangeType changeType)
        {
            // Applies the static check to the current entity. A failure is reported only on
            // IssuingBranch, with BranchInvalid and an empty message.
            if (DebitAccountIDIssuingBranchValidation(Entity))
                return EntityValidationStatus.InProcess;

            AddError("IssuingBranch", (Int32) ValidationCode.BranchInvalid, string.Empty);
            return EntityValidationStatus.Error;
        }
    }
}
