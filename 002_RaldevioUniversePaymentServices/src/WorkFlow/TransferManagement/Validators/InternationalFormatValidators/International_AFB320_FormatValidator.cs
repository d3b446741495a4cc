/*
 * Configures the generic international validator for the AFB320 format. It replaces the base's
 * full lists of payment methods, charge allocations, purposes and reminder modes with the values
 * of the AFB320 enums. It then registers branch, applicant, beneficiary, reason, currency-buy,
 * flag, invoice and economic-type rules alongside those the base added. Bank reminder modes stay
 * as the base set them.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators
{
	/// <summary>
	/// Implements the generic format AFB320 of international transfers.
	/// </summary>
	internal class International_AFB320_FormatValidator : InternationalFormatValidator
	{
		#region Fields
		/// <summary>
		/// Initializes all property values
		/// </summary>
		protected override void InitializeFields()
		{
			// This must run first so that the assignments below replace the base's full enum
			// lists.
			base.InitializeFields();

			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Int_AFB320, InternationalMethodOfPayment>(typeof(MethodOfPayment_Int_AFB320));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Int_AFB320, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Int_AFB320));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Int_AFB320, PurposeType>(typeof(Purpose_Int_AFB320));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Int_AFB320, ReminderMode>(typeof(ReminderMode_Int_AFB320));
		}

		/// <summary>
		/// Initializes Rule Collection
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);
			AddCheckRule(10, ApplicantAndPayerValidation);
			// This is registered directly, not through EqualApplicantPayorIssuingBranchValidation.
			// The branch match is therefore checked even when the company code differs from the
			// applicant code. It warns only when both branches are filled and differ.
			AddCheckRule(10, EqualIssuingBranchDebitAccountIDBranchValidation);
			AddCheckRule(10, IssuingBranchValidation);
			// With an occasional third party the descriptions must match; otherwise the
			// beneficiary and payee codes must match.
			AddCheckRule(10, BeneficiaryPayeeValidation);		// Client specification

			AddCheckRule(20, Reason1RequiredValidation);
			AddCheckRule(20, CurrencyBuyFlagAndTextValidation);

			// These lambdas read InternationalRules on each run, because EndCheck discards the
			// rules object and the getter builds a fresh one for the next transfer.
			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => InternationalRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => InternationalRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => InternationalRules.NettingFlagValidation());
			AddCheckRule(40, () => InternationalRules.PriorityFlagValidation());
			AddCheckRule(40, () => InternationalRules.RTGSFlagValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			AddCheckRule(40, InvoicesValidation);
			// The economic type is checked against the payee account branch country.
			AddCheckRule(60, EconomicTypeValidation);
		}
		#endregion
	}
}
