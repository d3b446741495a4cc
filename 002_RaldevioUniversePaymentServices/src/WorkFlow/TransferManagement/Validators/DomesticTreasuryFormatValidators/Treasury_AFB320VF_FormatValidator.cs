/*
 * Configures the domestic treasury validator for the AFB320VF format. InitializeFields keeps the
 * base defaults and then loads the payment method, charge allocation, purpose and reminder lists
 * from the Tre_AFB320VF format types. InitializeRules appends applicant, payer and issuing branch
 * checks at 10, and flag and free text checks at 40.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_AFB320VF_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_AFB320VF, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_AFB320VF));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_AFB320VF, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_AFB320VF));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_AFB320VF, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_AFB320VF));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_AFB320VF, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_AFB320VF));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            // Unlike AFB160, no rules are added at 20 or 60 here, and the rules at 40 include no
            // priority flag check.
            AddCheckRule(10, ApplicantAndPayerValidation);
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
            // Each DomesticRules call sits in a lambda, so the DomesticRules instance is looked up
            // when the rule runs, not when it is registered.
            AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            AddCheckRule(40, FreeTextValidation);
        }
    }
}
