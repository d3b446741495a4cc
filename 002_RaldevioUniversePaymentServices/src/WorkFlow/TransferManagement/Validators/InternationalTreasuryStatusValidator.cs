/*
 * Adds status checks for international treasury transfers on top of the base status rules: a
 * required reference, a required beneficiary code, a rate check and a currency-buy flag and text
 * check. Two helper rule objects are created lazily and carry part of the work. StartCheck binds
 * the transfer to both helpers before the base, so they hold it before any rule runs. EndCheck
 * ends and discards them, so the next check starts with new instances.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators {
    internal class InternationalTreasuryStatusValidator : TypedPaymentBaseStatusValidator<IInternationalTreasuryTransfer> {

        private BasePaymentFormatRules<IInternationalTreasuryTransfer> paymentBaseRules;
        /// <summary>
        /// Created on first read; after EndCheck sets the field to null, the next read builds a
        /// fresh instance.
        /// </summary>
        public BasePaymentFormatRules<IInternationalTreasuryTransfer> PaymentBaseRules {
            get {
                if (paymentBaseRules == null) {
                    paymentBaseRules = new BasePaymentFormatRules<IInternationalTreasuryTransfer>();
                }
                return paymentBaseRules;
            }
        }

        private PaymentInternationalRules<IInternationalTreasuryTransfer> _paymentInternationalRules;
        public PaymentInternationalRules<IInternationalTreasuryTransfer> PaymentInternationalRules {
            get {
                if (_paymentInternationalRules == null) {
                    _paymentInternationalRules = new PaymentInternationalRules<IInternationalTreasuryTransfer>();
                }
                return _paymentInternationalRules;
            }
        }

        /// <summary>
        /// Initialize rules validator instance depending on the transfer type.
        /// </summary>
        protected override void InitializeRules() {
            base.InitializeRules();

            // The lambda reads PaymentBaseRules only when the rule runs, so the helper is not
            // created while rules are being registered.
            AddCheckRule((short)10, () => PaymentBaseRules.ReferenceRequiredValidation());
            AddCheckRule((short)10, CmpBeneficiaryRequeredValidation);
            AddCheckRule((short)20, RateValidation);
            AddCheckRule((short)20, CurrencyBuyFlagAndTextValidation);
        }

        public override void StartCheck(IInternationalTreasuryTransfer transfer) {
            PaymentBaseRules.StartCheck(transfer);
            PaymentInternationalRules.StartCheck(transfer);
            base.StartCheck(transfer);
        }

        public override void EndCheck() {
            // Tests the fields rather than the properties, so ending a check never creates a
            // helper only to end it.
            if (paymentBaseRules != null) {
                paymentBaseRules.EndCheck();
                paymentBaseRules = null;
            }
            if (_paymentInternationalRules != null) {
                _paymentInternationalRules.EndCheck();
                _paymentInternationalRules = null;
            }
            base.EndCheck();
        }

        /// <summary>
        /// Verifies beneficiary requeredness for payment international.
        /// </summary>
        /// <returns>true if valid</returns>
        protected bool CmpBeneficiaryRequeredValidation() {
            return StringRequiredValidation(Transfer.CmpBeneficiaryCode, "Beneficiary");
        }

        /// <summary>
        /// Verifies rate amount.
        /// </summary>
        protected bool RateValidation() {
            return PaymentInternationalRules.RateValidation(Transfer.Rate);
        }

        /// <summary>
        /// Verifies currency buy flag and text validation.
        /// </summary>
        protected bool CurrencyBuyFlagAndTextValidation() {
            // Passes the flag, its reference text and the field label used for reporting.
            return FlagAndTextValidation(Transfer.CurrencyBuyFlag, Transfer.CurrencyBuyReference, "Currency buy reference");
        }
    }
}
