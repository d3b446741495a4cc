/*
 * Sets up the domestic validator for PAYORD transfers. InitializeFields fills the allowed lists
 * from the PAYORD types and turns on the non-resident flag option used by the country code and
 * economic type check. InitializeRules adds status-keyed checks after the base rules. The
 * New-status access check uses the interchange-issuer-flag variant of the applicant and payer
 * check. There are no intercompany or free-text checks.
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
    internal class Domestic_PAYORD_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The base runs first, so the flag and lists set here replace any base values.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // This is the only format in this set that turns this flag on. It affects
            // DomesticCountryCodeEconomicTypeValidation, registered below.
            useNonResidentFlagsForCountryCodeEconomicType = true;
            // The list is built from the PAYORD type, which is passed as both the generic source
            // argument and a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_PAYORD, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_PAYORD));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_PAYORD,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_PAYORD));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_PAYORD,
                PurposeType>(typeof(Purpose_Dom_PAYORD));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_PAYORD,
                ReminderMode>(typeof(ReminderMode_Dom_PAYORD));
        }

        protected override void InitializeRules()
        {
            // The base rules are registered first.
            base.InitializeRules();

            // For security reasons, validate that we can have access to the accounts involved with this transfer
            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(ApplicantAndPayerInterchangeIssuerFlagValidation));
            // This follows the interchange-issuer variant of the applicant and payer check, not
            // ApplicantAndPayerValidation.
            AddCheckRule(StatusCheck.ValidStatus.New, new StatusCheck(DebitAccountIDIssuingBranchValidation));
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BankReminderFlagComboTextValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.BeneficiaryIDRequiredFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ExclusiveSettlementFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ContractSettlementFlagValidation()));
            // Priority is the last flag check here, and no IntercompanyFlagValidation is
            // registered.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.PriorityFlagValidation()));
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(InvoicesValidation));
            // This single All-status rule uses the non-resident flag setting from
            // InitializeFields.
            AddCheckRule(StatusCheck.ValidStatus.All, new StatusCheck(DomesticCountryCodeEconomicTypeValidation));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
