/*
 * Sets up the domestic validator for MT101 transfers. It fills the allowed payment methods, charge
 * allocations, purposes and reminder modes from the MT101 types, and adds only two checks to the
 * base rules. It registers no New-status or All-status rules.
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
    internal class Domestic_MT101_FormatValidator : DomesticFormatValidator

    {
        /// <summary>
        /// The MT101 lists are assigned after the base setup, so they replace any base values.
        /// </summary>
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // The list is built from the MT101 type, given both as the generic source argument and
            // as a Type.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_MT101, 
                DomesticMethodOfPayment>(typeof (MethodOfPayment_Dom_MT101));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_MT101,
                DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_MT101));
            purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_MT101,
                PurposeType>(typeof(Purpose_Dom_MT101));
            reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_MT101,
                ReminderMode>(typeof(ReminderMode_Dom_MT101));
        }

        protected override void InitializeRules()
        {
            // The base rules run first. Only a currency check and a reminder combo-text check are
            // added.
            base.InitializeRules();

            // Apply these validation rules
            AddCheckRule(StatusCheck.ValidStatus.Inserted, new StatusCheck(CurrencyCodeValidation));
            // This check reads DomesticRules when it runs because the call sits inside a lambda.
            AddCheckRule(StatusCheck.ValidStatus.Validated, new StatusCheck(() => DomesticRules.ReminderFlagComboTextValidation()));
        }
    }
#pragma warning restore 1591 // control->Missing XML comment for publicly visible type or member
}
