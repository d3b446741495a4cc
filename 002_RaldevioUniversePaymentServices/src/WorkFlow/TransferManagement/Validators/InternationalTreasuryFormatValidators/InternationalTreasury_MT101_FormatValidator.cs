/*
 * Format rules for the MT101 variant. It narrows payment methods, charge allocations and reminder
 * modes to values converted from MT101-specific enums. It adds the debit account branch check, an
 * amount flag check, reminder, beneficiary ID, settlement and bilateral instruction flag checks
 * through the helper, and both payee country checks.
 */
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasury_MT101_FormatValidator : InternationalTreasuryFormatValidator
	{
		protected override void InitializeFields()
		{
			// Base fields first, so the narrowed sets below replace the full enum defaults, while
			// purpose types and bank reminder modes stay as the base set them.
			base.InitializeFields();
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_IntTre_MT101, InternationalMethodOfPayment>(typeof(MethodOfPayment_IntTre_MT101));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_IntTre_MT101, Services.CommonElements.InternationalAllocationOfCharges>(typeof(AllocationOfCharges_IntTre_MT101));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_IntTre_MT101, ReminderMode>(typeof(ReminderMode_IntTre_MT101));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(20, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => InternationalRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			// Economic type and country code are both checked against the payee account branch
			// country, unlike the PAYORD variant, which registers only the first.
			AddCheckRule(60, EconomicTypeValidation);
			AddCheckRule(60, CountryCodeValidation);
		}
	}
}
