/*
 * Sets up the XML_VDOM domestic format. Its value sets come from the XML_VDOM enums, and it
 * registers only the required-reference rule on top of those the base validator adds.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
	internal class Domestic_XML_VDOM_FormatValidator : DomesticFormatValidator
	{
		protected override void InitializeFields()
		{
			base.InitializeFields();

			// References may be 35 characters long, the same as for SCTDOM.
			referenceLength = 35;
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_XML_VDOM, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_XML_VDOM));
			// The shared charge-allocation enum is converted into itself, so every allocation
			// value is accepted.
			allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.DomesticAllocationOfCharges, Services.CommonElements.DomesticAllocationOfCharges>(typeof(Services.CommonElements.DomesticAllocationOfCharges));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_XML_VDOM, PurposeType>(typeof(Purpose_Dom_XML_VDOM));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_XML_VDOM, ReminderMode>(typeof(ReminderMode_Dom_XML_VDOM));
			// Of the three domestic formats in this folder, only this one also restricts the bank
			// reminder modes.
			bankReminderModes = ruleValidator.ConvertArray<BankReminderMode_Dom_XML_VDOM, ReminderMode>(typeof(BankReminderMode_Dom_XML_VDOM));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			// This order should be according to the order of Actions in XML_VDOM
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.ReferenceRequiredValidation());
		}
	}
}
