/*
 * Sets up the domestic validator for MT100 transfers. InitializeFields fills the allowed payment
 * methods, charge allocations, purposes and reminder modes from the MT100 types. InitializeRules
 * adds status-keyed checks after the base rules. This format also requires a reference at New
 * status and checks invoices and free text. It leaves reasonLine1Length as the base sets it.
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
    internal class Domestic_MT100_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The base runs first, and the MT100 lists are assigned after it. No reason line length is
        /// set here.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // The list is built from the MT100 type, which is passed as both the generic source
            // argument and a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_MT100, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_MT100));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_MT100,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_MT100));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_MT100,
                PurposeType>(typeof(Purpose_Dom_MT100));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_MT100,
                ReminderMode>(typeof(ReminderMode_Dom_MT100));
        }

        protected override void InitializeRules()
        {
            // The base rules come first. The reference-required check below is the first MT100
            // rule added.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(() => ExternalRules.ReferenceRequiredValidation()));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerValidation));
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            // Priority is the first Validated check here, and there are no beneficiary-ID,
            // settlement or intercompany flag checks.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            // This format uses the combo-text reminder check, not ReminderFlagValidation.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(InvoicesValidation));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(FreeTextValidation));
            // The only rule registered for All statuses.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
