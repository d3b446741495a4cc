/*
 * Configures the domestic treasury validator for the MT101 format. InitializeFields keeps the base
 * defaults and loads the payment method, charge allocation, purpose and reminder lists from the
 * Tre_MT101 format types. InitializeRules adds the issuing branch check at 10 and a single
 * reminder check at 40.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_MT101_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_MT101, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_MT101));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_MT101, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_MT101));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_MT101, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_MT101));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_MT101, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_MT101));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
            // Uses the combo-text reminder rule in place of ReminderFlagValidation, which most
            // other validators here register. No other flag checks are added.
            AddCheckRule(40, () => DomesticRules.ReminderFlagComboTextValidation());
        }
    }
}
