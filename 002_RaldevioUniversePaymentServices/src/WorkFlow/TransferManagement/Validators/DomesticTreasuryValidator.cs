/*
 * Validates domestic treasury transfers. On top of the payment base rules it adds a check between
 * the issuing branch's country currency and the transaction currency, and it brings in two
 * sub-validators: an internal-payment one and a domestic one. Each sub-validator is created on
 * demand by its property getter, which registers its rules with this validator. StartValidate
 * starts the internal sub-validator, then the domestic one, then the base. EndValidate unwinds
 * them in the same order and clears both fields, so the next cycle builds new instances.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    public class DomesticTreasuryValidator : TypedPaymentBaseValidator<IDomesticTreasuryTransfer>
    {
        /// <summary>
        /// Both fields stay null until their getters run. EndValidate and Dispose reset them to
        /// null.
        /// </summary>
        private PaymentInternalValidator<IDomesticTreasuryTransfer> internalValidator;
        private DomesticBaseValidator<IDomesticTreasuryTransfer> domesticValidator;

        public DomesticTreasuryValidator()
        {
            AddValidationRule((int) ValidationRulePriority.InDependent, CurrencyValidation);
        }

        public override void Dispose()
        {
            if (internalValidator != null)
            {
                internalValidator.Dispose();
                internalValidator = null;
            }

            if (domesticValidator != null)
            {
                domesticValidator.Dispose();
                domesticValidator = null;
            }
            base.Dispose();
        }

        public PaymentInternalValidator<IDomesticTreasuryTransfer> InternalValidator
        {
            get
            {
                if (internalValidator == null)
                {
                    internalValidator = new PaymentInternalValidator<IDomesticTreasuryTransfer>();
                    AddValidatorRules(internalValidator);
                }
                return internalValidator;
            }
        }

        public DomesticBaseValidator<IDomesticTreasuryTransfer> DomesticValidator
        {
            get
            {
                if (domesticValidator == null)
                {
                    domesticValidator = new DomesticBaseValidator<IDomesticTreasuryTransfer>();
                    AddValidatorRules(domesticValidator);
                }
                return domesticValidator;
            }
        }

        public override void StartValidate(object transfer)
        {
            // Going through the properties rather than the fields forces creation and rule
            // registration before the base starts.
            InternalValidator.StartValidate(transfer);
            DomesticValidator.StartValidate(transfer);
            base.StartValidate(transfer);
        }

        public override void EndValidate()
        {
            if (internalValidator != null)
            {
                // Each sub-validator's rules are removed before it ends, so this validator no
                // longer holds them afterwards.
                RemoveRules(internalValidator);
                internalValidator.EndValidate();
                internalValidator = null;
            }
            if (domesticValidator != null)
            {
                RemoveRules(domesticValidator);
                domesticValidator.EndValidate();
                domesticValidator = null;
            }
            base.EndValidate();
        }

        [ValidatedProperty("IssuingBranch"),
        ValidatedProperty("CurrencyCode")]
        protected EntityValidationStatus CurrencyValidation(EntityChangeType changeType)
        {
            // On a mismatch, IssuingBranch and CurrencyCode both get the same code and message,
            // and Error is returned. A consistent pair returns InProcess.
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
