/*
 * Validates international treasury transfers by combining an internal payment validator and an
 * international validator with the base checks. Each sub-validator is created lazily, and its
 * rules are merged into this validator when it is created. StartValidate starts both, which
 * creates them, and then starts the base. EndValidate detaches their rules, ends them and drops
 * them, while Dispose releases any that still exist.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators {
    public class InternationalTreasuryValidator : TypedPaymentBaseValidator<IInternationalTreasuryTransfer> {
        #region Internal Validator

        protected PaymentInternalValidator<IInternationalTreasuryTransfer> internalValidator;
        public PaymentInternalValidator<IInternationalTreasuryTransfer> InternalValidator {
            get {
                if (internalValidator == null) {
                    internalValidator = new PaymentInternalValidator<IInternationalTreasuryTransfer>();
                    // Rules are merged only at creation; since EndValidate nulls the field, the
                    // next run creates a new instance and merges its rules again.
                    AddValidatorRules(internalValidator);
                }
                return internalValidator;
            }
        }

        #endregion Internal Validator

        #region International Validator

        protected InternationalBaseValidator<IInternationalTreasuryTransfer> internationalValidator;
        public InternationalBaseValidator<IInternationalTreasuryTransfer> InternationalValidator {
            get {
                if (internationalValidator == null) {
                    internationalValidator = new InternationalBaseValidator<IInternationalTreasuryTransfer>();
                    AddValidatorRules(internationalValidator);
                }
                return internationalValidator;
            }
        }

        #endregion International Validator

        /// <summary>
        /// Disposes only the sub-validators that were created, without detaching their rules.
        /// </summary>
        public override void Dispose() {
            if (internationalValidator != null) {
                internationalValidator.Dispose();
                internationalValidator = null;
            }

            if (internalValidator != null) {
                internalValidator.Dispose();
                internalValidator = null;
            }

            base.Dispose();
        }

        public override void StartValidate(object transfer) {
            InternalValidator.StartValidate(transfer);
            InternationalValidator.StartValidate(transfer);

            base.StartValidate(transfer);
        }

        public override void EndValidate() {
            if (internalValidator != null) {
                // Detaching the rules before dropping the instance keeps a later run from holding
                // the rules of both the old and the new sub-validator.
                RemoveRules(internalValidator);
                internalValidator.EndValidate();
                internalValidator = null;
            }

            if (internationalValidator != null) {
                RemoveRules(internationalValidator);
                internationalValidator.EndValidate();
                internationalValidator = null;
            }

            base.EndValidate();
        }
    }
}
