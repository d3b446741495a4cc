/*
 * Sets up the domestic validator for MT102 transfers. InitializeFields fills the allowed payment
 * methods, charge allocations, purposes and reminder modes from the MT102 types. InitializeRules
 * adds status-keyed checks after the base rules. The set includes a required reference, account
 * access checks at New status, and the full group of domestic flag checks. It ends with invoice
 * and free-text checks at Validated and one rule for all statuses. No reason line length is set.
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
    internal class Domestic_MT102_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The MT102 values are assigned after the base call, so they are the ones kept.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // The list is built from the MT102 type, which is passed as the generic source
            // argument and as a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_MT102, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_MT102));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_MT102,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_MT102));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_MT102,
                PurposeType>(typeof(Purpose_Dom_MT102));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_MT102,
                ReminderMode>(typeof(ReminderMode_Dom_MT102));
        }

        protected override void InitializeRules()
        {
            // The base rules are registered before the MT102 checks.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(() => ExternalRules.ReferenceRequiredValidation()));
            // The reference-required check is registered above this line, so it precedes the
            // access checks in registration order.
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerValidation));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            // Each lambda reads DomesticRules when the check runs, not at registration.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BeneficiaryIDRequiredFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ExclusiveSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ContractSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.IntercompanyFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            // Invoices and free text are checked at Validated status.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(InvoicesValidation));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(FreeTextValidation));
            // This is the only All-status rule, added last.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
