/*
 * Format rules for the DTAZV variant. It narrows payment methods, charge allocations and reminder
 * modes to DTAZV-converted values and adds issuer, beneficiary/payee, amount and flag checks. The
 * separate economic type and country code checks are replaced by one residency-dependent check.
 */
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasury_DTAZV_FormatValidator : InternationalTreasuryFormatValidator
	{
		protected override void InitializeFields()
		{
			// Base fields first, so the narrowed sets below replace the full enum defaults.
			base.InitializeFields();
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_IntTre_DTAZV, InternationalMethodOfPayment>(typeof(MethodOfPayment_IntTre_DTAZV));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_IntTre_DTAZV, Services.CommonElements.InternationalAllocationOfCharges>(typeof(AllocationOfCharges_IntTre_DTAZV));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_IntTre_DTAZV, ReminderMode>(typeof(ReminderMode_IntTre_DTAZV));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(10, BeneficiaryPayeeValidation);
			AddCheckRule(20, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => InternationalRules.NettingFlagValidation());
			AddCheckRule(40, () => InternationalRules.RTGSFlagValidation());
			AddCheckRule(60, InternationalCountryCodeEconomicTypeEmptyValidation);
		}

		/// <summary>
		/// Passes at once when the payee and payer have the same non-resident status. Only when
		/// they differ does it require country code and economic type through the helper. For
		/// example, a non-resident payee with a resident payer runs the required check, and its
		/// result is returned.
		/// </summary>
		public bool InternationalCountryCodeEconomicTypeEmptyValidation()
		{
			return (Transfer.CmpPayeeIsNonResident == Transfer.PayerIsNonResident) || InternationalRules.RequiredCountryCodeEconomicTypeValidation();
		}
	}
}
