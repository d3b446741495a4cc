using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    #region Interface
    /// <summary>
    /// Validator for a new transfer
    /// </summary>
    #endregion
#pragma warning disable 1591 // control->Missing XML comment for publicly visible type or member
    internal class Domestic_CLIEOP3_FormatValidator : DomesticFormatValidator

    {


        /// <summary>
        /// The assignments come after the base call, so if the base sets any of these fields, the
        /// CLIEOP3 values are the ones kept.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            reasonLine1Length = LimitConst.DomReason1LengthCLIEOP3;
            // Each list is built from the CLIEOP3 type, which is passed both as the source type
            // argument and as a Type, and is returned as the shared domestic type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_CLIEOP3, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_CLIEOP3));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_CLIEOP3,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_CLIEOP3));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_CLIEOP3,
                PurposeType>(typeof(Purpose_Dom_CLIEOP3));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_CLIEOP3,
                ReminderMode>(typeof(ReminderMode_Dom_CLIEOP3));
        }

        protected override void InitializeRules()
        {
            // The base rules are registered before the format-specific checks below.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerValidation));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(Reason1RequiredValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(Reason1Validation));
            // Each DomesticRules check is wrapped in a lambda, so DomesticRules is read when the
            // check runs, not when the rule is registered.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BeneficiaryIDRequiredFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ExclusiveSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ContractSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.IntercompanyFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(InvoicesValidation));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(FreeTextValidation));
            // This is the only rule registered under the All status rather than a single status.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
