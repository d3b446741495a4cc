/*
 * Format rules for the ISO XML VTSI variant. It narrows payment methods, charge allocations and
 * reminder modes and sets the reference length to 35. It adds checks that tie ID and payee notice
 * data to the make-available payment method and reject any payee bank notice data.
 */
using System;

using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasury_ISO_XML_VTSI_FormatValidator : InternationalTreasuryFormatValidator
	{
		protected override void InitializeFields()
		{
			base.InitializeFields();
			// Set after the base call, so it overrides whatever reference length the base fields
			// set.
			referenceLength = 35;
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_IntTre_ISO_XML_VTSI, InternationalMethodOfPayment>(typeof(MethodOfPayment_IntTre_ISO_XML_VTSI));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_IntTre_ISO_XML_VTSI, Services.CommonElements.InternationalAllocationOfCharges>(typeof(AllocationOfCharges_IntTre_ISO_XML_VTSI));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_IntTre_ISO_XML_VTSI, ReminderMode>(typeof(ReminderMode_IntTre_ISO_XML_VTSI));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			AddCheckRule(40, IDRequiredFlagValidation);
			AddCheckRule(40, PayeeNoticeValidation);
			AddCheckRule(40, PayeeBankNoticeValidation);
		}

		protected bool IDRequiredFlagValidation()
		{
			// The beneficiary ID flag is accepted only with the make-available method. Any other
			// method with the flag set adds a warning and fails.
			if ((Transfer.MethodOfPayment != InternationalMethodOfPayment.MakeAvailable) && Transfer.BeneficiaryIDRequiredFlag)
			{
				Transfer.AddWarning("ID required is not correct");
				return false;
			}
			return true;
		}

		protected bool PayeeBankNoticeValidation()
		{
			// Any sign of bank notice data (a set flag, a mode other than none, or a non-empty
			// number) adds a warning and fails, whatever the payment method.
			if (Transfer.PayeeBankReminderFlag || 
				(Transfer.PayeeBankReminderMode != ReminderMode.RmdMode_None) ||
				!String.IsNullOrEmpty(Transfer.PayeeBankReminderNumber))
			{
				Transfer.AddWarning("Invalid Payee bank notice");
				return false;
			}
			return true;
		}

		protected bool PayeeNoticeValidation()
		{
			//according to specification it must be checked only if payment method is different from make available
			if (Transfer.PayeeReminderFlag || 
				(Transfer.PayeeReminderMode != ReminderMode.RmdMode_None) ||
				!String.IsNullOrEmpty(Transfer.PayeeReminderNumber))
			{
				// With make-available, notice data passes. For example, a set payee reminder flag
				// with any other method adds a warning and fails.
				if (Transfer.MethodOfPayment != InternationalMethodOfPayment.MakeAvailable)
				{
					Transfer.AddWarning("Invalid Payee notice");
					return false;
				}
			}
			return true;
		}
	}
}
