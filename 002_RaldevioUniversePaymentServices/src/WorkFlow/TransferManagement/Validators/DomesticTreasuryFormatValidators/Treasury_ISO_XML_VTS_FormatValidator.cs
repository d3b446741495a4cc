/*
 * Configures the domestic treasury validator for the ISO XML VTS format. InitializeFields keeps
 * the base defaults, sets a 35-character reference length, and loads the four allowed-value lists
 * from the Tre_ISO_XML_VTS format types. On top of the base rules, InitializeRules adds only the
 * debit account issuing branch check at 10.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_ISO_XML_VTS_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            // This matches the 35 set by the SCTDOM validator; the other validators here keep the
            // base reference length.
            referenceLength = 35;

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_ISO_XML_VTS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_ISO_XML_VTS));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_ISO_XML_VTS, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_ISO_XML_VTS));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_ISO_XML_VTS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_ISO_XML_VTS));
            reminderModes = ruleValidator.ConvertArray<CommonElements.Formats.ReminderMode_Tre_ISO_XML_VTS, Raldevio.Universe.Payment.WorkFlow.TransferManagement.ReminderMode>(typeof(CommonElements.Formats.ReminderMode_Tre_ISO_XML_VTS));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            // No flag, reason or country code checks are added for this format.
            AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
        }
    }
}
