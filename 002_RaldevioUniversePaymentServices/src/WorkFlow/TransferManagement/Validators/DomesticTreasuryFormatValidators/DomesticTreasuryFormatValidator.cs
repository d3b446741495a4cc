/*
 * Validates domestic treasury transfers. It builds on the typed payment validator and takes part
 * of its rules from two helper rule sets, domestic rules and payment-base rules. Both helpers are
 * created lazily on first use. StartCheck hands them the transfer, and EndCheck and Dispose
 * release them and set them to null, so each check starts with fresh instances. The default value
 * sets accept every enum value. The allowed methods, charges, purposes and reminder modes are read
 * back through properties inside the registered checks.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
	internal class DomesticTreasuryFormatValidator : TypedPaymentBaseFormatValidator<IDomesticTreasuryTransfer>
	{
		/// <summary>
		/// Created on first access through DomesticRules; set to null again by EndCheck and
		/// Dispose.
		/// </summary>
		private Validators.DomesticFormatValidators.DomesticFormatRules<IDomesticTreasuryTransfer> domesticRules;
		private BasePaymentFormatRules<IPaymentBaseEntity> paymantBaseRules;

		/// <summary>
		/// Subclasses may narrow these in an InitializeFields override. The checks read them only
		/// through the matching properties.
		/// </summary>
		protected DomesticMethodOfPayment[] methodsOfPayment;
		protected DomesticAllocationOfCharges[] allocationOfCharges;
		protected short reasonLine1Length;
		protected bool useNonResidentFlagsForCountryCodeEconomicType;

		/// <summary>
		/// The parameterless constructor supplies a new RuleValidator.
		/// </summary>
		public DomesticTreasuryFormatValidator()
			: this(new RuleValidator())
		{
		}

		public DomesticTreasuryFormatValidator(RuleValidator validator)
			: base(validator)
		{
		}

		/// <summary>
		/// Each helper is disposed and set to null before the base, so a second call does nothing
		/// for them.
		/// </summary>
		public override void Dispose()
		{
			if (domesticRules != null)
			{
				domesticRules.Dispose();
				domesticRules = null;
			}
			if (paymantBaseRules != null)
			{
				paymantBaseRules.Dispose();
				paymantBaseRules = null;
			}
			base.Dispose();
		}

		protected override void InitializeFields()
		{
			base.InitializeFields();

			reasonLine1Length = 35;
			useNonResidentFlagsForCountryCodeEconomicType = false;
			// By default every enum value is allowed. Enum.GetValues returns an array of the enum
			// type, so each as-cast succeeds.
			methodsOfPayment = Enum.GetValues(typeof(DomesticMethodOfPayment)) as DomesticMethodOfPayment[];
			allocationOfCharges = Enum.GetValues(typeof(DomesticAllocationOfCharges)) as DomesticAllocationOfCharges[];
			purposeTypes = Enum.GetValues(typeof(PurposeType)) as PurposeType[];
			reminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
			bankReminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			// Reference length is Required; payment mode, charges and purpose are Mandatory; the
			// two reminder modes are Optional.
			AddCheckRule((short)RuleCategoryOrdinal.Required, ReferenceLengthValidation);
			AddCheckRule((short)RuleCategoryOrdinal.Mandatory, MethodOfPaymentValidation);
			AddCheckRule((short)RuleCategoryOrdinal.Mandatory, DisbursementFlagValidation);
			AddCheckRule((short)RuleCategoryOrdinal.Mandatory, PurposeValidation);
			AddCheckRule((short)RuleCategoryOrdinal.Optional, PayeeReminderModeValidation);
			AddCheckRule((short)RuleCategoryOrdinal.Optional, PayeeBankReminderModeValidation);
		}

		public Validators.DomesticFormatValidators.DomesticFormatRules<IDomesticTreasuryTransfer> DomesticRules
		{
			get
			{
				if (domesticRules == null)
				{
					// The domestic helper receives the current ForGUIonly flag when it is created.
					// Later changes reach it through SetForGUIonly.
					domesticRules = new Validators.DomesticFormatValidators.DomesticFormatRules<IDomesticTreasuryTransfer>(ForGUIonly);
				}
				return domesticRules;
			}
		}

		public BasePaymentFormatRules<IPaymentBaseEntity> PaymantBaseRules
		{
			get
			{
				if (paymantBaseRules == null)
				{
					paymantBaseRules = new BasePaymentFormatRules<IPaymentBaseEntity>();
				}
				return paymantBaseRules;
			}
		}

		public DomesticMethodOfPayment[] MethodsOfPayment
		{
			get
			{
				return methodsOfPayment;
			}
		}

		public DomesticAllocationOfCharges[] AllocationOfCharges
		{
			get
			{
				return allocationOfCharges;
			}
		}

		public short ReasonLine1Length
		{
			get
			{
				return reasonLine1Length;
			}
		}

		public bool UseNonResidentFlagsForCountryCodeEconomicType
		{
			get
			{
				return useNonResidentFlagsForCountryCodeEconomicType;
			}
		}

		/// <summary>
		/// The flag is pushed only to a domestic helper that already exists. One created later
		/// picks the flag up in its constructor.
		/// </summary>
		protected override void SetForGUIonly(bool value)
		{
			base.SetForGUIonly(value);
			if (domesticRules != null)
			{
				domesticRules.ForGUIonly = value;
			}
		}

		/// <summary>
		/// Both helpers receive the transfer before base.StartCheck. The property getters create
		/// them here if EndCheck has cleared them.
		/// </summary>
		public override void StartCheck(IDomesticTreasuryTransfer transfer)
		{
			PaymantBaseRules.StartCheck(transfer);
			DomesticRules.StartCheck(transfer);
			base.StartCheck(transfer);
		}

		/// <summary>
		/// Ends and drops both helpers, so the next StartCheck builds new instances for the next
		/// transfer.
		/// </summary>
		public override void EndCheck()
		{
			if (paymantBaseRules != null)
			{
				paymantBaseRules.EndCheck();
				paymantBaseRules = null;
			}
			if (domesticRules != null)
			{
				domesticRules.EndCheck();
				domesticRules = null;
			}
			base.EndCheck();
		}

		/// <summary>
		/// Compares the payer's country code with the payee's country code ordinally, so case
		/// differences count as a mismatch.
		/// </summary>
		public bool PayerPayeeCountriesDifferentValidation()
		{
			if (string.CompareOrdinal(Transfer.PayerCountryCode, Transfer.CmpPayeeCountryCode) != 0)
			{
				((IEntityValidation)Transfer).AddWarning("Payer and Payee countries are different");
				return false;
			}
			return true;
		}

		/// <summary>
		/// GUI-only mode skips this check. Otherwise it fails when the method of payment is not in
		/// MethodsOfPayment.
		/// </summary>
		protected bool MethodOfPaymentValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}
			// ConditionValidation gets the negated IsIn, so a true first argument marks the value
			// as invalid for "Payment mode".
			return ConditionValidation(!IsIn(Transfer.MethodOfPayment, MethodsOfPayment), "Payment mode");
		}

		protected bool DisbursementFlagValidation()
		{
			return DomesticRules.AllocationOfChargesValidation(AllocationOfCharges);
		}

		public bool PurposeValidation()
		{
			return DomesticRules.PurposeValidation(PurposeTypes);
		}

		/// <summary>
		/// Like the payment-mode check, this is skipped in GUI-only mode and fails when the value
		/// is outside ReminderModes.
		/// </summary>
		protected bool PayeeReminderModeValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}
			return ConditionValidation(!IsIn(Transfer.PayeeReminderMode, ReminderModes), "Payee reminder mode");
		}

		protected bool PayeeBankReminderModeValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}
			// This check tests against BankReminderModes, but it reports under the same "Payee
			// reminder mode" label as the check above.
			return ConditionValidation(!IsIn(Transfer.PayeeBankReminderMode, BankReminderModes), "Payee reminder mode");
		}

		protected bool DomesticCountryCodeEconomicTypeValidation()
		{
			// The non-resident flag of the payee is passed through to the helper. With the default
			// false setting, that flag is given but the helper is told not to use it.
			return PaymantBaseRules.CountryCodeEconomicTypeValidation(UseNonResidentFlagsForCountryCodeEconomicType, Transfer.CmpPayeeIsNonResident);
		}

		protected bool Reason1Validation()
		{
			if (ForGUIonly)
			{
				return true;
			}
			// Uses ReasonLine1Length, which is 35 unless a subclass changes it.
			return DomesticRules.DomesticReason1Validation(ReasonLine1Length);
		}

		/// <summary>
		/// Fails when the base free-text check fails or when IsStringTooLong(0) holds for
		/// FreeText3. In both cases it adds the "should be empty" warning.
		/// </summary>
		public override bool FreeTextValidation()
		{
			if (!base.FreeTextValidation() || Transfer.FreeText3.IsStringTooLong(0))
			{
				((IEntityValidation)Transfer).AddWarning("The Free text should be empty");
				return false;
			}
			return true;
		}
	}
}
