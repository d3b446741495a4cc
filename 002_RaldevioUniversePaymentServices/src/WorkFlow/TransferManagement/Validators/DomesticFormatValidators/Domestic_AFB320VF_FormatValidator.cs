/*
 * Configures validation of domestic transfers in the AFB320VF format. InitializeFields loads
 * format-specific payment methods, charge allocations, purposes and reminder modes while keeping
 * the base reference length and limits. InitializeRules adds applicant/payer, branch, currency,
 * flag, free-text and invoice checks to the base ones.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

    internal class Domestic_AFB320VF_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // Base defaults come first; only the four lists below are replaced.
            base.InitializeFields();
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_AFB320VF, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_AFB320VF));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_AFB320VF, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_AFB320VF));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_AFB320VF, PurposeType>(typeof(Purpose_Dom_AFB320VF));
            this.reminderModes = this.ruleValidator.ConvertArray<ReminderMode_Dom_AFB320VF, ReminderMode>(typeof(ReminderMode_Dom_AFB320VF));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            this.AddCheckRule(10, this.ApplicantAndPayerValidation);
            this.AddCheckRule(10, this.DebitAccountIDIssuingBranchValidation);
            this.AddCheckRule(20, this.CurrencyCodeValidation);
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            this.AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            // No priority-flag or country/economic type check is registered for this format.
            this.AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
          
            this.AddCheckRule(40, this.FreeTextValidation);
            // Registered last yet filed under 30, a lower number than the 40 rules added before
            // it. Its place therefore rests on how AddCheckRule uses that number rather than on
            // call order.
            this.AddCheckRule(30, this.InvoicesValidation);
        }

        #endregion
    }
}
