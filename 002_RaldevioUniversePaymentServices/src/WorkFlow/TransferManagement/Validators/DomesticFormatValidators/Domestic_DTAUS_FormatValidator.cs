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
    internal class Domestic_DTAUS_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The fields are set after the base call, so if the base sets any of them, the DTAUS
        /// values win.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            reasonLine1Length = LimitConst.DomReason1LengthDTAUS;
            // Each list is built from the DTAUS type, which is given both as the generic source
            // argument and as a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_DTAUS, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_DTAUS));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_DTAUS,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_DTAUS));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_DTAUS,
                PurposeType>(typeof(Purpose_Dom_DTAUS));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_DTAUS,
                ReminderMode>(typeof(ReminderMode_Dom_DTAUS));
        }

        protected override void InitializeRules()
        {
            // The base rules are registered first, and the DTAUS checks follow.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerValidation));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(Reason1Validation));
            // The lambda wrappers make each check read DomesticRules at run time rather than at
            // registration.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BeneficiaryIDRequiredFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ExclusiveSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ContractSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.IntercompanyFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            // This is the single All-status rule, and it comes after every single-status rule.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
