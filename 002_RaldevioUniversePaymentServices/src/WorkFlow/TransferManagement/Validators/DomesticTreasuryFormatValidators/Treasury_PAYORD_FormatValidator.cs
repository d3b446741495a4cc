/*
 * Configures the domestic treasury validator for the PAYORD format. InitializeFields keeps the
 * base defaults, loads the four allowed-value lists from the Tre_PAYORD types, and turns on the
 * non-resident flags option. InitializeRules appends the issuing branch and interchange issuer
 * flag checks at 10, six flag checks at 40, and the country code economic type check at 60.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_PAYORD_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_PAYORD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_PAYORD));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_PAYORD, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_PAYORD));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_PAYORD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_PAYORD));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_PAYORD, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_PAYORD));
            // This is assigned after the lists but still after base.InitializeFields, so it
            // replaces any base value, just as in AFB160.
            useNonResidentFlagsForCountryCodeEconomicType = true;
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
            // Takes the place of the ApplicantAndPayerValidation used by several other formats. No
            // free text check is added at 40 for this format.
            AddCheckRule(10, ApplicantAndPayerInterchangeIssuerFlagValidation);
            AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
        }
    }
}
