/*
 * Configures the domestic treasury validator for the DTAUS format. InitializeFields keeps the base
 * defaults, sets a 27-character first reason line, and loads the payment method, charge
 * allocation, reminder and bank reminder lists from the Tre_DTAUS types. InitializeRules appends
 * applicant, payer and branch checks at 10, purpose and first-reason checks at 20, seven flag
 * checks at 40, and the country code economic type check at 60.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_DTAUS_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            reasonLine1Length = 27;

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_DTAUS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_DTAUS));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_DTAUS, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_DTAUS));
            // purposeTypes is not assigned here, so it keeps the value base.InitializeFields
            // leaves.
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_DTAUS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_DTAUS));
            // Among these validators, only this one fills bankReminderModes. Its rules use
            // BankReminderFlagValidation instead of the combo-text variant.
            bankReminderModes = ruleValidator.ConvertArray<CommonElements.Formats.BankReminderMode_Tre_DTAUS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.BankReminderMode_Tre_DTAUS));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();
            AddCheckRule(10, ApplicantAndPayerValidation);
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
            AddCheckRule(20, PurposeValidation);
            // Both Reason1RequiredValidation and Reason1Validation are added here, where AFB160
            // adds only Reason1Validation.
            AddCheckRule(20, Reason1RequiredValidation);
            AddCheckRule(20, Reason1Validation);
            AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.BankReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
        }
    }
}
