/*
 * Validates international transfers by merging an external payment validator and an international
 * validator into the base checks, using the same lazy creation, start and teardown pattern for
 * both. It also registers its own rule for the bilateral instruction fields and adds a zero-amount
 * check to the property rules. StartValidate starts the external validator first, then the
 * international one, then the base.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators {
    public class InternationalValidator : TypedPaymentBaseValidator<IInternationalTransfer> {
        #region International Validator
        protected InternationalBaseValidator<IInternationalTransfer> internationalValidator;
        public InternationalValidator() {
            // Registered once per instance in the constructor, unlike the sub-validators' rules,
            // which are merged again on each run.
            AddValidationRule(40, BilateralInstructionValidation);
        }
        public InternationalBaseValidator<IInternationalTransfer> BaseInternationalValidator {
            get {
                if (internationalValidator == null) {
                    internationalValidator = new InternationalBaseValidator<IInternationalTransfer>();
                    AddValidatorRules(internationalValidator);
                }
                return internationalValidator;
            }
        }

        #endregion International Validator

        #region External Validator

        protected PaymentExternalValidator<IInternationalTransfer> externalValidator;
        public PaymentExternalValidator<IInternationalTransfer> ExternalValidator {
            get {
                if (externalValidator == null) {
                    externalValidator = new PaymentExternalValidator<IInternationalTransfer>();
                    AddValidatorRules(externalValidator);
                }
                return externalValidator;
            }
        }

        #endregion External Validator

        public override void Dispose() {
            if (internationalValidator != null) {
                internationalValidator.Dispose();
                internationalValidator = null;
            }

            if (externalValidator != null) {
                externalValidator.Dispose();
                externalValidator = null;
            }

            base.Dispose();
        }

        public override void StartValidate(object transfer) {
            // Reading the properties creates any missing sub-validator and merges its rules before
            // it starts.
            ExternalValidator.StartValidate(transfer);
            BaseInternationalValidator.StartValidate(transfer);

            base.StartValidate(transfer);
        }

        public override void EndValidate() {
            if (externalValidator != null) {
                RemoveRules(externalValidator);
                externalValidator.EndValidate();
                externalValidator = null;
            }

            if (internationalValidator != null) {
                RemoveRules(internationalValidator);
                internationalValidator.EndValidate();
                internationalValidator = null;
            }

            base.EndValidate();
        }

        protected override void InitPropertyValidationRules() {
            // prevent from stack overflow
            if (m_propValidationRules != null) return;
            // The guard above makes any call after m_propValidationRules is set a no-op, so the
            // base setup and the zero-amount rule are not repeated.
            base.InitPropertyValidationRules();
            PropValidationRules.Add(32, ZeroAmountValidation);
        }

        /// <summary>
        /// Attached to both bilateral instruction properties; the text is allowed only when the
        /// flag is set. Example: flag false with text "X" records FieldMustBeEmpty on
        /// BilateralInstructionText and returns Incorrect. Flag false with null or empty text, or
        /// flag true with any text, returns Correct.
        /// </summary>
        [ValidatedProperty("BilateralInstructionFlag")]
        [ValidatedProperty("BilateralInstructionText")]
        protected EntityValidationStatus BilateralInstructionValidation(EntityChangeType changeType) {
            if (!Entity.BilateralInstructionFlag && !string.IsNullOrEmpty(Entity.BilateralInstructionText)) {
                AddError("BilateralInstructionText", (int)PaymentTransferErrorCode.FieldMustBeEmpty, string.Empty);
                return EntityValidationStatus.Incorrect;
            }
            return EntityValidationStatus.Correct;
        }
    }
}
