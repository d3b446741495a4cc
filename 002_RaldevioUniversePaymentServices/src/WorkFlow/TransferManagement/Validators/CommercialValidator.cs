/*
 * Validates commercial transfers by adding two rules to the payment base rules: a
 * debit-account/issuing-branch check and a check of the transaction currency against the issuing
 * branch's country currency. An external sub-validator is built on first access and its rules are
 * registered with this validator. It is started on the same transfer before the base validation
 * begins. EndValidate unregisters it, ends it and drops the reference, so each validation cycle
 * gets a fresh one.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    public class CommercialValidator : TypedPaymentBaseValidator<ICommercialTransfer>
    {
        /// <summary>
        /// Null between validation cycles. Only the ExternalValidator getter creates it, and
        /// EndValidate or Dispose clears it.
        /// </summary>
        protected PaymentExternalValidator<ICommercialTransfer> externalValidator;

        public CommercialValidator()
        {
            AddValidationRule((int) ValidationRulePriority.Normal, DebitAccountIDIssuingBranchValidation);
            AddValidationRule((int) ValidationRulePriority.InDependent, CurrencyValidation);
        }

        public override void Dispose()
        {
            if (externalValidator != null)
            {
                externalValidator.Dispose();
                externalValidator = null;
            }
            base.Dispose();
        }

        public PaymentExternalValidator<ICommercialTransfer> ExternalValidator
        {
            get
            {
                if (externalValidator == null)
                {
                    externalValidator = new PaymentExternalValidator<ICommercialTransfer>();
                    AddValidatorRules(externalValidator);
                }
                return externalValidator;
            }
        }

        public override void StartValidate(object transfer)
        {
            ExternalValidator.StartValidate(transfer);
            base.StartValidate(transfer);
        }

        public override void EndValidate()
        {
            if (externalValidator != null)
            {
                // Rules are removed before the sub-validator ends. The field is cleared so the
                // next StartValidate builds and registers a new instance.
                RemoveRules(externalValidator);
                externalValidator.EndValidate();
                externalValidator = null;
            }
            base.EndValidate();
        }

        protected override void InitPropertyValidationRules()
        {
            // Returns early once the rule table exists, so repeated calls never add
            // ZeroAmountValidation twice.
            if (m_propValidationRules != null)
                return;
            base.InitPropertyValidationRules();
            PropValidationRules.Add((int) EntityChangeType.NoChange, ZeroAmountValidation);
        }

        [ValidatedProperty("CurrencyCode"),
        ValidatedProperty("IssuingBranch")]
        protected EntityValidationStatus CurrencyValidation(EntityChangeType changeType)
        {
            // The branch country currency and its in/out type decide which transaction currencies
            // are accepted. On failure the same code and message go on both IssuingBranch and
            // CurrencyCode, so either field shows the conflict.
            if (!TransferService.CurrencyValidation(Entity.BranchCountryCurrencyCode, Entity.CurrencyCode,
                                                    Entity.BranchCountryCurrencyInOutType))
            {
                string err = SR.Reject_Desc_InconsistantIssuingBranchAndTrxCurr;
                AddError("IssuingBranch", (int) ValidationCode.TrxRejectInvalidCurrenyAndIB, err);
                AddError("CurrencyCode", (int) ValidationCode.TrxRejectInvalidCurrenyAndIB, err);
                return EntityValidationStatus.Error;
            }

            return EntityValidationStatus.InProcess;
        }
    }
}
