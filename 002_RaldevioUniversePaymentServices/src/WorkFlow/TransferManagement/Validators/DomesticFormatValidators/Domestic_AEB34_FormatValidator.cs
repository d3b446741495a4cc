/*
 * Configures validation of domestic transfers in the AEB34 format. InitializeFields sets a
 * 12-character reference, the AEB34 maximum amount and format-specific payment methods, charge
 * allocations, purposes and reminder modes, and InitializeRules adds its checks to the base set.
 * DueDateValidation is defined here. It rejects drafts that carry a due date and adds a warning to
 * the transfer.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Kernel.Data;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

    internal class Domestic_AEB34_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // Runs before the assignments below so the format's values replace any base defaults.
            base.InitializeFields();
            this.referenceLength = 12;
            this.maxAmount = LimitConst.MaxAmountAEB34;
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_AEB34, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_AEB34));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_AEB34, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_AEB34));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_AEB34, PurposeType>(typeof(Purpose_Dom_AEB34));
            this.reminderModes = this.ruleValidator.ConvertArray<ReminderMode_Dom_AEB34, ReminderMode>(typeof(ReminderMode_Dom_AEB34));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            this.AddCheckRule(10, () => ExternalRules.ReferenceRequiredValidation());
            this.AddCheckRule(10, this.DebitAccountIDIssuingBranchValidation);
            this.AddCheckRule(20, this.AmountMaxValueValidation);
            this.AddCheckRule(20, this.CurrencyCodeValidation);
            // Unlike AEB34_1, this format also checks the second reason line and the due date at
            // 20. It ends with the country/economic type check rather than the AEB34_1 mandatory
            // checks.
            this.AddCheckRule(20, () => DomesticRules.DomesticReason2Validation());
            this.AddCheckRule(20, this.DueDateValidation); 
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            this.AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            this.AddCheckRule(60, this.DomesticCountryCodeEconomicTypeValidation);
        }
         
        protected bool DueDateValidation()
        {
            // An unset due date is stored as Database.DATETIME_DEF_VALUE_FOR_DBNULL, and for Draft
            // or DraftLetter any other value is refused. A draft dated for next week returns false
            // with "Invalid due date", while a transfer with any other method passes whatever its
            // due date.
            if (this.IsIn(this.Transfer.MethodOfPayment, DomesticMethodOfPayment.Draft, DomesticMethodOfPayment.DraftLetter)
                && this.Transfer.DueDate != Database.DATETIME_DEF_VALUE_FOR_DBNULL)
            {
                this.Transfer.AddWarning("Invalid due date");
                return false;
            }
            return true;
        }


        #endregion
    }
}
