namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

    internal class Domestic_AFB160_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // Called first so the values set below replace the base defaults.
            base.InitializeFields();
            this.referenceLength = 12;
            this.reasonLine1Length = LimitConst.DomReason1LengthAFB160;
            // Among the validators shown, only this one sets this flag; the others keep the base
            // value.
            this.useNonResidentFlagsForCountryCodeEconomicType = true;
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_AFB160, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_AFB160));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_AFB160, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_AFB160));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_AFB160, PurposeType>(typeof(Purpose_Dom_AFB160));
            this.reminderModes = this.ruleValidator.ConvertArray<ReminderMode_Dom_AFB160, ReminderMode>(typeof(ReminderMode_Dom_AFB160));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            // ApplicantAndPayerValidation takes the place of the reference-required check that the
            // AEB34 validators register at this level.
            this.AddCheckRule(10, this.ApplicantAndPayerValidation);
            this.AddCheckRule(10, this.DebitAccountIDIssuingBranchValidation);
            this.AddCheckRule(20, this.CurrencyCodeValidation);
            this.AddCheckRule(20, this.Reason1Validation);
            // Unlike the AEB34 and CBI_PC validators, this format registers no
            // BankReminderFlagComboTextValidation, but it does register invoice and free-text
            // checks.
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
            this.AddCheckRule(40, this.InvoicesValidation);
            this.AddCheckRule(40, this.FreeTextValidation);
            this.AddCheckRule(60, this.DomesticCountryCodeEconomicTypeValidation);
        }

        #endregion
    }
}
