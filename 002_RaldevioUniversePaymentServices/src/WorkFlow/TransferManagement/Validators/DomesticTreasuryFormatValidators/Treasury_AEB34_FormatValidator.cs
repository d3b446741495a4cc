/*
 * Configures the domestic treasury validator for the AEB34 format. InitializeFields lets the base
 * set its defaults, then replaces the payment method, charge allocation, purpose and reminder
 * lists with ones converted from the Tre_AEB34 format types. InitializeRules adds a
 * required-reference check and the issuing branch check at 10, the second domestic reason check at
 * 20, flag and free text checks at 40, and the country code economic type check at 60.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_AEB34_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_AEB34, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_AEB34));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_AEB34, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_AEB34));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_AEB34, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_AEB34));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_AEB34, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_AEB34));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            // Wrapped in a lambda so PaymantBaseRules is read when the rule runs; a method group
            // would bind to the instance held at registration.
            AddCheckRule(10, () => PaymantBaseRules.ReferenceRequiredValidation());
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

            // Uses the second reason rule, where the ACH CCD validator uses Reason3ACHValidation.
            AddCheckRule(20, () => DomesticRules.DomesticReason2Validation());

            AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            AddCheckRule(40, FreeTextValidation);

            AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
        }
    }
}
