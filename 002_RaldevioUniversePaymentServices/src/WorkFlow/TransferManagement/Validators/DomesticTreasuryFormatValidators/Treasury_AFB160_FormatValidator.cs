/*
 * Configures the domestic treasury validator for the AFB160 format. After the base defaults,
 * InitializeFields sets the first reason line length, turns on the non-resident flags option and
 * loads the four allowed-value lists from the Tre_AFB160 format types. InitializeRules appends
 * applicant, payer and issuing branch checks at 10, Reason1Validation at 20, flag and free text
 * checks at 40, and the country code economic type check at 60.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_AFB160_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // Replaces the base value with 31 characters for the first reason line; the DTAUS
            // validator uses 27.
            reasonLine1Length = 31;
            // Among these validators, only this one and the PAYORD validator set this true; the
            // others keep the base value for the check registered at 60.
            useNonResidentFlagsForCountryCodeEconomicType = true;

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_AFB160, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_AFB160));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_AFB160, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_AFB160));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_AFB160, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_AFB160));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_AFB160, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_AFB160));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(10, ApplicantAndPayerValidation);
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

            AddCheckRule(20, Reason1Validation);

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
