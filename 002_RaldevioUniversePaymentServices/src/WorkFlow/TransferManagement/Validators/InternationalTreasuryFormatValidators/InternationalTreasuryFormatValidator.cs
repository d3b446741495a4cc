/*
 * Validates the format of international treasury transfers. It holds the allowed value sets for
 * method of payment, allocation of charges, purpose and reminder modes, and registers format rules
 * that check the transfer against them. Several checks are handed to a lazily created
 * international rules helper. InitializeFields fills every set with all values of its enum, except
 * purpose types, which are converted from a treasury-specific enum. Format subclasses call it
 * first and then replace some sets with narrower ones. StartCheck binds the helper to the transfer
 * before the base check, and EndCheck ends and drops it.
 */
using System;

using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators
{
	internal class InternationalTreasuryFormatValidator : TypedPaymentBaseFormatValidator<IInternationalTreasuryTransfer>
	{
		private PaymentInternationalRules<IInternationalTreasuryTransfer> internationalRules;
		protected InternationalMethodOfPayment[] methodsOfPayment;
		/// <summary>
		/// Allowed charge allocations, passed to the disbursement flag check. It holds all enum
		/// values unless a subclass replaces it.
		/// </summary>
		protected Services.CommonElements.InternationalAllocationOfCharges[] allocationOfCharges;

		public InternationalTreasuryFormatValidator(Core.Services.TransferManagement.ValidationManagement.RuleValidator validator) : base(validator) { }

		public InternationalTreasuryFormatValidator()
			: this(new RuleValidator())
		{
		}


		public override void Dispose()
		{
			if (internationalRules != null)
			{
				internationalRules.Dispose(); internationalRules = null;
			}
			base.Dispose();
		}

		protected override void InitializeFields()
		{
			base.InitializeFields();

			// Enum.GetValues returns an array whose runtime type is the enum array, so the as-cast
			// succeeds and yields the full value list.
			methodsOfPayment = Enum.GetValues(typeof(InternationalMethodOfPayment)) as InternationalMethodOfPayment[];
			allocationOfCharges = Enum.GetValues(typeof(Services.CommonElements.InternationalAllocationOfCharges)) as Services.CommonElements.InternationalAllocationOfCharges[];
			purposeTypes = ruleValidator.ConvertArray<Purpose_IntTre, PurposeType>(typeof(Purpose_IntTre));
			reminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
			// Bank reminder modes start as the full enum, and none of the format subclasses
			// replaces them, unlike reminderModes.
			bankReminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ReferenceLengthValidation);
			AddCheckRule(20, AmountMaxValueValidation);
			AddCheckRule(20, MethodOfPaymentValidation);
			AddCheckRule(20, DisbursementFlagValidation);
			AddCheckRule(20, PurposeValidation);
			AddCheckRule(40, PayeeReminderModeValidation);
			AddCheckRule(40, PayeeBankReminderModeValidation);
		}

		public PaymentInternationalRules<IInternationalTreasuryTransfer> InternationalRules
		{
			get
			{
				if (internationalRules == null)
				{
					internationalRules = new PaymentInternationalRules<IInternationalTreasuryTransfer>();
				}
				return internationalRules;
			}
		}

		public InternationalMethodOfPayment[] MethodsOfPayment
		{
			get
			{
				return methodsOfPayment;
			}
		}
		public Services.CommonElements.InternationalAllocationOfCharges[] AllocationOfCharges
		{
			get
			{
				return allocationOfCharges;
			}
		}

		public override void StartCheck(IInternationalTreasuryTransfer transfer)
		{
			// The helper must be bound to the transfer before the base check runs the registered
			// rules that call into it.
			InternationalRules.StartCheck(transfer);

			base.StartCheck(transfer);
		}

		public override void EndCheck()
		{
			if (internationalRules != null)
			{
				// Dropping the helper after ending it makes the next StartCheck create a fresh one
				// for the next transfer.
				internationalRules.EndCheck(); internationalRules = null;
			}

			base.EndCheck();
		}

		protected bool MethodOfPaymentValidation()
		{
			return InternationalRules.MethodOfPaymentValidation(ForGUIonly, methodsOfPayment);
		}
		public bool DisbursementFlagValidation()
		{
			return InternationalRules.DisbursementFlagValidation(ForGUIonly, allocationOfCharges);
		}
		public bool PurposeValidation()
		{
			return InternationalRules.PurposeValidation(ForGUIonly, purposeTypes);
		}
		protected bool PayeeReminderModeValidation()
		{
			// In GUI-only mode the reminder mode check is skipped and counts as passed.
			if (ForGUIonly) return true;
			return ConditionValidation(!IsIn(Transfer.PayeeReminderMode, ReminderModes), "Payee reminder mode");
		}
		protected bool PayeeBankReminderModeValidation()
		{
			if (ForGUIonly) return true;
			return ConditionValidation(!IsIn(Transfer.PayeeBankReminderMode, BankReminderModes), "Payee reminder mode");
		}
		public bool BeneficiaryPayeeValidation()
		{
			// When the payee code and the beneficiary code differ as compared by IsEqualTo, this
			// adds a warning to the transfer and fails. The AFB320 and DTAZV subclasses register
			// it.
			if (!Transfer.CmpPayeeCode.IsEqualTo(Transfer.CmpBeneficiaryCodeIntTre))
			{
				Transfer.AddWarning("The Beneficiary and Payee are not identical");
				return false;
			}
			return true;
		}
		protected bool EconomicTypeValidation()
		{
			// Both helpers below check the payee account branch country through the base
			// overloads, and each subclass chooses which of them to register.
			return EconomicTypeValidation(Transfer.PayeeAccountBranchCountry);
		}
		protected bool CountryCodeValidation()
		{
			return CountryCodeValidation(Transfer.PayeeAccountBranchCountry);
		}
	}
}
