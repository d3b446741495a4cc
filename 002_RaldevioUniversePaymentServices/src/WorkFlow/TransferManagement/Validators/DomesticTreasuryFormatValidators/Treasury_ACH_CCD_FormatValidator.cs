/*
 * Sets up the domestic treasury validator for the ACH CCD format through two overrides of
 * DomesticTreasuryFormatValidator. InitializeFields keeps the base defaults and then swaps in four
 * allowed-value lists built from the Tre_ACH_CCD format types. InitializeRules keeps the base
 * rules and appends this format's checks under the numbers 10, 20, 40 and 60 passed to
 * AddCheckRule. The base class decides when both hooks run.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_ACH_CCD_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            // Runs before the assignments below, so the format lists replace whatever the base
            // assigns rather than being overwritten by it.
            base.InitializeFields();

            // Each list is read from a format-specific type and converted to the shared type named
            // second; for example, MethodOfPayment_Tre_ACH_CCD becomes DomesticMethodOfPayment.
            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_ACH_CCD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_ACH_CCD));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_ACH_CCD, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_ACH_CCD));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_ACH_CCD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_ACH_CCD));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_ACH_CCD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_ACH_CCD));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(10, ApplicantAndPayerValidation);
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

            AddCheckRule(20, () => DomesticRules.Reason3ACHValidation());

            AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            AddCheckRule(40, FreeTextValidation);

            AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
        }
    }
}
