/*
 * Sets up the domestic validator for PS2 transfers. InitializeFields fills the allowed payment
 * methods, charge allocations, purposes and reminder modes from the PS2 types. InitializeRules
 * adds status-keyed checks after the base rules. The set matches MT102's: reference required,
 * account access checks, the full group of domestic flag checks, free text, and one rule for all
 * statuses. The invoice check here is registered under the Update status.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    #region Interface
    /// <summary>
    /// Validator for a new transfer
    /// </summary>
    #endregion
#pragma warning disable 1591 // control->Missing XML comment for publicly visible type or member
    internal class Domestic_PS2_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The PS2 values are assigned after the base call, so they are the ones kept. No reason
        /// line length is set.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // The list is built from the PS2 type, given both as the generic source argument and
            // as a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_PS2, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_PS2));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_PS2,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_PS2));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_PS2,
                PurposeType>(typeof(Purpose_Dom_PS2));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_PS2,
                ReminderMode>(typeof(ReminderMode_Dom_PS2));
         }

        protected override void InitializeRules()
        {
            // The base rules are registered before the PS2 checks.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(() => ExternalRules.ReferenceRequiredValidation()));
            // This follows the reference-required check, so it comes second among the New-status
            // rules.
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerValidation));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            // Each DomesticRules call sits in a lambda, so DomesticRules is read when the check
            // runs.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BeneficiaryIDRequiredFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ExclusiveSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ContractSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.IntercompanyFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            // The invoice check is keyed to the Update status, while the checks around it use
            // Validated.
            AddCheckRule(StatusCheck.ValidStatus.Update, new StatusCheck(InvoicesValidation));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(FreeTextValidation));
            // This is the only rule registered for All statuses.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
