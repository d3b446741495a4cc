using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators
{
	/// <summary>
	/// Implements the migration format AEB34-1 of international transfers.
	/// </summary>
	internal class International_AEB34_1_FormatValidator : InternationalFormatValidator
	{
		#region Fields
		/// <summary>
		/// Initializes all property values
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			// The AEB34-1 enums narrow the base lists; bank reminder modes stay at every
			// ReminderMode value.
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Int_AEB34_1, InternationalMethodOfPayment>(typeof(MethodOfPayment_Int_AEB34_1));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Int_AEB34_1, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Int_AEB34_1));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Int_AEB34_1, PurposeType>(typeof(Purpose_Int_AEB34_1));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Int_AEB34_1, ReminderMode>(typeof(ReminderMode_Int_AEB34_1));
		}

		/// <summary>
		/// Initializes Rule Collection
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			// Group 10 holds the account and branch checks, run with those the base adds.
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

			AddCheckRule(20, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());
			// Large amounts need purpose text; the limit lives in the base
			// PurposeForLargAmountValidation.
			AddCheckRule(20, PurposeForLargAmountValidation);

			AddCheckRule(40, InvoicesValidation);
			AddCheckRule(40, DirectValidation);
			AddCheckRule(40, () => InternationalRules.NettingFlagValidation());
			AddCheckRule(40, () => InternationalRules.PriorityFlagValidation());
			AddCheckRule(40, () => InternationalRules.RTGSFlagValidation());
			AddCheckRule(40, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
			// Economic and country mandatory checks are added last, in group 60.
			AddCheckRule(60, EconomicMandatoryAEB34_1Validation);
			AddCheckRule(60, CountryMandatoryAEB34_1Validation);
		}
		#endregion

		#region Purpose Validation
		/// <summary>
		/// Checks the consistency of the purpose in relation to the fill in of purpose text
		/// for large amounts.
		/// </summary>
		protected bool PurposeForLargAmountValidation()
		{
			return PurposeForLargAmountValidation(Transfer.Purpose);
		}
		#endregion

		#region Invoices and direct validations
		/// <summary>
		/// Checks the validity of the direct indicator, either B or C.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool DirectValidation()
		{
			return ExternalRules.DirectValidation(Transfer.Direct);
		}
		#endregion
	}
}
