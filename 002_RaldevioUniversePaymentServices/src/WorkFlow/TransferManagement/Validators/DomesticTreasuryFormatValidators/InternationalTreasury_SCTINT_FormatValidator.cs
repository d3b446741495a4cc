/*
 * Tailors the international treasury format checks to the SCT_INT channel by overriding two setup
 * hooks of its base validator. InitializeFields narrows the reference length and the allowed
 * payment methods, charge allocations and purposes. InitializeRules adds SEPA checks on the format
 * and branch country of both accounts and on the currency. Each override calls its base version
 * first, so the base defaults exist before these values replace or extend them.
 */
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators {
    /// <summary>
    /// Dedicated format validator for treasury transfers to be sent to external bank with channel SCT_INT.
    /// </summary>
    internal class InternationalTreasury_SCTINT_FormatValidator : InternationalTreasuryFormatValidator
    {
        /// <summary>
        /// Initializes format specific fields.
        /// </summary>
        protected override void InitializeFields() {
            base.InitializeFields();

            // Replaces the base reference length with this format's limit of 35.
            referenceLength = 35;
            // Each allowed-value list is built from a format-specific type in
            // CommonElements.Formats, passed both as type argument and as typeof, and stored in
            // the field the base declares.
            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_IntTre_SCTINT, InternationalMethodOfPayment>(
                typeof(CommonElements.Formats.MethodOfPayment_IntTre_SCTINT));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_IntTre_SCTINT, CommonElements.InternationalAllocationOfCharges>(
                typeof(CommonElements.Formats.AllocationOfCharges_IntTre_SCTINT));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_IntTre_SCTINT, PurposeType>(
                typeof(CommonElements.Formats.Purpose_IntTre_SCTINT));
        }
       
        /// <summary>
        /// Initializes format specific rules.
        /// </summary>
        protected override void InitializeRules() {
            base.InitializeRules();
            
            AddCheckRule((short)10, SEPADebitAccountFormatTypeValidation);
            AddCheckRule((short)10, SEPACreditAccountFormatTypeValidation);
            AddCheckRule((short)10, DebitAccountBranchCountrySEPAValidation);
            AddCheckRule((short)10, CreditAccountBranchCountrySEPAValidation);
            AddCheckRule((short)20, CurrencyCodeSEPAValidation);
        }
    }
}
