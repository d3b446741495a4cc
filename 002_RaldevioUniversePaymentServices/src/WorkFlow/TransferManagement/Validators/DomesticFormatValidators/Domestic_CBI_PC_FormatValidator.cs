/*
 * Configures validation of domestic transfers in the CBI_PC format. InitializeFields loads
 * format-specific payment methods, charge allocations, purposes and reminder modes, keeping the
 * base reference length and amount limits. InitializeRules adds the format's checks to the base
 * set, including a reasons check and a country/economic type check.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

    internal class Domestic_CBI_PC_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // Base initialization runs first so the lists below replace its defaults.
            base.InitializeFields();
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_CBI_PC, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_CBI_PC));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_CBI_PC, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_CBI_PC));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_CBI_PC, PurposeType>(typeof(Purpose_Dom_CBI_PC));
            this.reminderModes = this.ruleValidator.ConvertArray<ReminderMode_Dom_CBI_PC, ReminderMode>(typeof(ReminderMode_Dom_CBI_PC));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            this.AddCheckRule(10, this.ApplicantAndPayerValidation);
            this.AddCheckRule(10, this.DebitAccountIDIssuingBranchValidation);
            this.AddCheckRule(20, this.CurrencyCodeValidation);
            // Among the validators shown, only this one registers EmptyReasonsRequiredValidation,
            // in place of the reason-line checks other formats add.
            this.AddCheckRule(20, this.EmptyReasonsRequiredValidation);
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            this.AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            // As in AFB320VF, invoices are filed under 30 although they are added after the 40
            // rules.
            this.AddCheckRule(30, this.InvoicesValidation);
            // Unlike AFB160, this validator leaves useNonResidentFlagsForCountryCodeEconomicType
            // at its base value.
            this.AddCheckRule(60, this.DomesticCountryCodeEconomicTypeValidation);
        }

        #endregion
    }
}
