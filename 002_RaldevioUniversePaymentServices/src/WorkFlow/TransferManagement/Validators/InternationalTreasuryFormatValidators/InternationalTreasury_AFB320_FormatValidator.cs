/*
 * Format rules for the AFB320 variant. It narrows the method-of-payment, charge-allocation and
 * reminder-mode sets to values converted from AFB320-specific enums. On top of the base treasury
 * rules it adds issuer, branch, beneficiary/payee, reason, flag and payee-country checks, with
 * most flag checks handed to the international rules helper.
 */
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasury_AFB320_FormatValidator : InternationalTreasuryFormatValidator
	{
		protected override void InitializeFields()
		{
			// The base call must come first because it fills every set with defaults, which the
			// three assignments below then overwrite. Purpose types and bank reminder modes keep
			// the base values.
			base.InitializeFields();
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_IntTre_AFB320, InternationalMethodOfPayment>(typeof(MethodOfPayment_IntTre_AFB320));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_IntTre_AFB320, Services.CommonElements.InternationalAllocationOfCharges>(typeof(AllocationOfCharges_IntTre_AFB320));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_IntTre_AFB320, ReminderMode>(typeof(ReminderMode_IntTre_AFB320));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(10, IssuingBranchValidation);
			AddCheckRule(10, BeneficiaryPayeeValidation);
			AddCheckRule(20, Reason1RequiredValidation);
			// Each lambda reads InternationalRules when the rule runs, so it reaches the helper
			// bound to the current transfer by StartCheck rather than one captured at
			// registration.
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => InternationalRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			AddCheckRule(40, () => InternationalRules.PriorityFlagValidation());
			AddCheckRule(40, () => InternationalRules.NettingFlagValidation());
			AddCheckRule(40, () => InternationalRules.RTGSFlagValidation());
			AddCheckRule(60, EconomicTypeValidation);
			AddCheckRule(60, CountryCodeValidation);
		}
	}
}
