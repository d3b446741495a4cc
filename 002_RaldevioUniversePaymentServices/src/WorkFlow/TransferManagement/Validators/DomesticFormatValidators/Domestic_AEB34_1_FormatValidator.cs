/*
 * Configures validation of domestic transfers in the AEB34_1 format. InitializeFields sets a
 * 12-character reference, the AEB34 maximum amount and format-specific lists of payment methods,
 * charge allocations, purposes and reminder modes, and InitializeRules adds its checks after the
 * base ones. Two thin wrappers turn checks that take an argument into the parameterless form that
 * AddCheckRule receives, feeding them values from the current transfer.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

    internal class Domestic_AEB34_1_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // Base defaults are set first and then replaced by the assignments below.
            base.InitializeFields();
            this.referenceLength = 12;
            // Shares LimitConst.MaxAmountAEB34 with Domestic_AEB34_FormatValidator.
            this.maxAmount = LimitConst.MaxAmountAEB34;
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_AEB34_1, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_AEB34_1));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_AEB34_1, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_AEB34_1));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_AEB34_1, PurposeType>(typeof(Purpose_Dom_AEB34_1));
            this.reminderModes = this.ruleValidator.ConvertArray<ReminderMode_Dom_AEB34_1, ReminderMode>(typeof(ReminderMode_Dom_AEB34_1));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            this.AddCheckRule(10, () => ExternalRules.ReferenceRequiredValidation());
            this.AddCheckRule(10, this.DebitAccountIDIssuingBranchValidation);
            this.AddCheckRule(20, this.AmountMaxValueValidation);
            this.AddCheckRule(20, this.CurrencyCodeValidation);
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
            this.AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            this.AddCheckRule(60, this.DirectValidation);
            this.AddCheckRule(60, this.PurposeForLargAmountValidation);
            // EconomicMandatoryAEB34_1Validation and CountryMandatoryAEB34_1Validation come from
            // the base class. Among the validators shown, only this one registers them, in place
            // of the country/economic type check the others add at 60.
            this.AddCheckRule(60, this.EconomicMandatoryAEB34_1Validation);
            this.AddCheckRule(60, this.CountryMandatoryAEB34_1Validation);
        }

        /// <summary>
        /// Passes the transfer's Direct value to ExternalRules.DirectValidation and returns its
        /// result unchanged, so this adds no logic of its own.
        /// </summary>
        protected bool DirectValidation()
        {
            return ExternalRules.DirectValidation(this.Transfer.Direct);
        }

        /// <summary>
        /// Resolves to the overload that takes a purpose, handing it this transfer's Purpose, and
        /// returns that result as is.
        /// </summary>
        protected bool PurposeForLargAmountValidation()
        {
            return this.PurposeForLargAmountValidation(this.Transfer.Purpose);
        }

        #endregion
    }
}
