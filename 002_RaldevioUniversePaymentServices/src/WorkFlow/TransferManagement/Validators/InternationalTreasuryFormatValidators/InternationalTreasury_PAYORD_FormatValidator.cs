/*
 * Format rules for the PAYORD variant. It narrows payment methods, charge allocations and reminder
 * modes to values converted from PAYORD-specific enums. It registers a debit account branch check,
 * an applicant, payer and interchange issuer flag check, an amount flag check and a run of flag
 * checks handed to the international rules helper.
 */
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasury_PAYORD_FormatValidator : InternationalTreasuryFormatValidator
	{
		protected override void InitializeFields()
		{
			// The base call comes first so the three assignments below replace the full enum
			// defaults it sets.
			base.InitializeFields();
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_IntTre_PAYORD, InternationalMethodOfPayment>(typeof(MethodOfPayment_IntTre_PAYORD));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_IntTre_PAYORD, Services.CommonElements.InternationalAllocationOfCharges>(typeof(AllocationOfCharges_IntTre_PAYORD));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_IntTre_PAYORD, ReminderMode>(typeof(ReminderMode_IntTre_PAYORD));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(10, ApplicantAndPayerInterchangeIssuerFlagValidation);
			AddCheckRule(20, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => InternationalRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.PriorityFlagValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			AddCheckRule(40, () => InternationalRules.NettingFlagValidation());
			AddCheckRule(40, () => InternationalRules.RTGSFlagValidation());
			// Only the economic type check on the payee account branch country is registered here.
			// The country code check defined in the base is not added, unlike in the AFB320 and
			// MT101 variants.
			AddCheckRule(60, EconomicTypeValidation);
		}
	}
}
