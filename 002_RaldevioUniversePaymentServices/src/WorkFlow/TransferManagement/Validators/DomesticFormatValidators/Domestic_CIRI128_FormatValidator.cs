/*
 * Adds the CIRI128 domestic format's own value sets and rule list to the shared domestic
 * validator. InitializeFields narrows the accepted payment methods, charge allocations, purposes
 * and reminder modes to the CIRI128 enums. InitializeRules then registers checks by category:
 * Required, Mandatory, Optional, Warning and Last. Some checks come from ExternalRules and
 * DomesticRules, and some are local. The local checks work on the current Transfer. They cap
 * amounts for check and postal-allotment payments, and they limit the length of the reason lines.
 */
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
	internal class Domestic_CIRI128_FormatValidator : DomesticFormatValidator
	{
		protected override void InitializeFields()
		{
			base.InitializeFields();

			// CIRI128 references may be 8 characters long; the SCTDOM and XML_VDOM formats in this
			// folder allow 35.
			referenceLength = 8;
			// Each array is built by converting a format-specific enum into the shared domain
			// enum, so only values defined for CIRI128 are offered.
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_CIRI128, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_CIRI128));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_CIRI128, Services.CommonElements.DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_CIRI128));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_CIRI128, PurposeType>(typeof(Purpose_Dom_CIRI128));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_CIRI128, ReminderMode>(typeof(ReminderMode_Dom_CIRI128));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			// This order should be according to the order of Actions in CIRI128
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.ReferenceRequiredValidation());
			// Within one category, rules are added in the order listed here.
			AddCheckRule((short)(RuleCategoryOrdinal.Required), ApplicantAndPayerValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Required), DebitAccountIDIssuingBranchValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Required), MaxAmountValueValidation);

			AddCheckRule((short)(RuleCategoryOrdinal.Mandatory), CurrencyCodeValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Mandatory), Reason4Validation);

			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.ReminderFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.BankReminderFlagComboTextValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.ExclusiveSettlementFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.ContractSettlementFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.IntercompanyFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.PriorityFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), FreeTextValidation);

			AddCheckRule((short)(RuleCategoryOrdinal.Warning), InvoicesValidation);

			AddCheckRule((short)(RuleCategoryOrdinal.Last), DomesticCountryCodeEconomicTypeValidation);
		}


		/// <summary>
		/// Returns the amount cap for the current payment method, or 0 when no cap applies. A
		/// non-zero cap is only possible when the currency is EUR or
		/// LimitConst.AmountCheckCurrencyCode.
		/// </summary>
		private decimal GetMaxAmount()
		{
			decimal retVal = 0;
			string currency = ((IEntityWithRate)Transfer).CurrencyCode;
			// Any other currency skips the switch and returns 0, which MaxAmountValueValidation
			// reads as "no limit".
			if (CurrencyManager.Instance.IsEUR(((IEntityWithRate)Transfer).CurrencyCode) || string.CompareOrdinal(currency, LimitConst.AmountCheckCurrencyCode) == 0)
			{
				switch (Transfer.MethodOfPayment)
				{
					case DomesticMethodOfPayment.CheckSendBneficiary:
					case DomesticMethodOfPayment.CheckSendAndPayBeneficiary:
					case DomesticMethodOfPayment.CheckRemitOrderingCustomer:
					case DomesticMethodOfPayment.CheckRemitOrderingCustomerAndPay:
						retVal = LimitConst.MaxAmountForCheckMethodOfPayment;
						break;
					case DomesticMethodOfPayment.PostalAllotmentPresentPayBeneficiary:
					case DomesticMethodOfPayment.PostalAllotmentPayRecipient:
					case DomesticMethodOfPayment.PostalAllotmentPayDomicile:
					case DomesticMethodOfPayment.PostalAllotmentPresentPayBeneficiaryAndPayer:
						retVal = LimitConst.MaxAmountForPostalAllotmentMethodOfPayment;
						break;
					// Methods outside the check and postal groups return 0 straight away, before
					// the conversion below.
					default:
						return retVal;
				}

				// The limit is divided by 40.3399 for EUR and by 1 otherwise; a constant of 403399
				// would give a EUR cap of 10000.
				retVal = retVal / (decimal)(CurrencyManager.Instance.IsEUR(((IEntityWithRate)Transfer).CurrencyCode) ? 40.3399 : 1);
			}
			return retVal;
		}

		/// <summary>
		/// Payments made with the plain Check or Standard method are never capped. Other methods
		/// fail with a warning when the amount is above GetMaxAmount.
		/// </summary>
		protected bool MaxAmountValueValidation()
		{
			if (!IsIn(Transfer.MethodOfPayment, DomesticMethodOfPayment.Check, DomesticMethodOfPayment.Standard))
			{
				decimal maxAmount = GetMaxAmount();
				// A cap of 0 disables the check, so unsupported currencies and methods always
				// pass.
				if (maxAmount > 0 && ((IEntityWithRate)Transfer).Amount > maxAmount)
				{
					((IEntityValidation)Transfer).AddWarning("The Transaction amount is superior to the limit");
					return false;
				}
			}
			return true;
		}

		protected bool Reason4Validation()
		{
			if (TransferService.EnumRequiredValueValidation(Transfer.MethodOfPayment, (IEntityValidation)Transfer, "Payment mode")
				&& Transfer.Reasons.Line1.IsStringTooLong(35)
				&& Transfer.Reasons.Line2.IsStringTooLong(35)
				&& Transfer.Reasons.Line3.IsStringTooLong(35)
				&& !string.IsNullOrEmpty(Transfer.Reasons.Line4))
			{
				((IEntityValidation)Transfer).AddWarning("The length of the Reason is too high");
				return false;
			}
			return true;
		}
	}
}
