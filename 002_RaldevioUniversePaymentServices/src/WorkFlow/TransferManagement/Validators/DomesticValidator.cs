/*
 * Validates domestic transfers by requiring an issuing branch and by combining an external-payment
 * sub-validator with the shared domestic one. Both are created on demand through their getters,
 * which hand them to AddValidatorRules. StartValidate starts the external one, then the domestic
 * one, then the base. EndValidate removes each one's rules, ends it and clears its field, so no
 * sub-validator is kept past a cycle. Dispose disposes whichever of them is still held.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    public class DomesticValidator : TypedPaymentBaseValidator<IDomesticTransfer>
    {
        /// <summary>
        /// Exposed as BaseDomesticValidator. Both fields are null between cycles.
        /// </summary>
        private DomesticBaseValidator<IDomesticTransfer> domesticValidator;
        private PaymentExternalValidator<IDomesticTransfer> externalValidator;

        public DomesticValidator()
        {
            AddValidationRule((int) ValidationRulePriority.Normal, IssuingBranchMandatoryValidation);
        }

        public override void Dispose()
        {
            if (domesticValidator != null)
            {
                domesticValidator.Dispose();
                domesticValidator = null;
            }

            if (externalValidator != null)
            {
                externalValidator.Dispose();
                externalValidator = null;
            }
            base.Dispose();
        }

        public PaymentExternalValidator<IDomesticTransfer> ExternalValidator
        {
            get
            {
                if (externalValidator == null)
                {
                    externalValidator = new PaymentExternalValidator<IDomesticTransfer>();
                    AddValidatorRules(externalValidator);
                }
                return externalValidator;
            }
        }

        public DomesticBaseValidator<IDomesticTransfer> BaseDomesticValidator
        {
            get
            {
                if (domesticValidator == null)
                {
                    domesticValidator = new DomesticBaseValidator<IDomesticTransfer>();
                    AddValidatorRules(domesticValidator);
                }
                return domesticValidator;
            }
        }

        public override void StartValidate(object transfer)
        {
            // Accessing the properties creates and registers any sub-validator not yet present, so
            // StartValidate never runs against a null field.
            ExternalValidator.StartValidate(transfer);
            BaseDomesticValidator.StartValidate(transfer);
            base.StartValidate(transfer);
        }

        public override void EndValidate()
        {
            // Skipped when the sub-validator was never created in this cycle, so EndValidate
            // without a prior StartValidate only runs the base step.
            if (externalValidator != null)
            {
                RemoveRules(externalValidator);
                externalValidator.EndValidate();
                externalValidator = null;
            }

            if (domesticValidator != null)
            {
                RemoveRules(domesticValidator);
                domesticValidator.EndValidate();
                domesticValidator = null;
            }
            base.EndValidate();
        }

        [ValidatedProperty("IssuingBranch")]
        protected EntityValidationStatus IssuingBranchMandatoryValidation(EntityChangeType changeType)
        {
            // A null or empty branch fails with PropertyNotFilled and an empty message. Any other
            // string, even whitespace, passes.
            if (string.IsNullOrEmpty(Entity.IssuingBranch))
            {
                AddError("IssuingBranch", (int) ValidationCode.PropertyNotFilled, string.Empty);
                return EntityValidationStatus.Error;
            }

            return EntityValidationStatus.InProcess;
        }
    }
}
