/*
 * Validates the format of domestic transfers. A base validator holds the allowed enum values and
 * registers numbered check rules, and four ACH variants narrow those values and add their own
 * rules. StartCheck opens a PaymentExternalRules and a DomesticFormatRules object on the transfer,
 * and the registered rules then run against Transfer. EndCheck closes both objects and clears
 * their fields, so the next StartCheck builds fresh ones through the lazy properties. Each
 * subclass overrides InitializeFields and InitializeRules, calls the base first, and then replaces
 * value arrays or adds rules. Several rules return true at once when ForGUIonly is set.
 */
using System;

using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
	/// <summary>
	/// Both rules helpers are reached through the DomesticRules and ExternalRules properties. Their
	/// fields stay null until first read and become null again after EndCheck or Dispose.
	/// </summary>
	internal class DomesticFormatValidator : TypedPaymentBaseFormatValidator<IDomesticTransfer>
	{
		private DomesticFormatRules<IDomesticTransfer> domesticRules;

		private PaymentExternalRules<IDomesticTransfer> externalRules;

		#region Constructors

		/// <summary>
		/// Hands a new RuleValidator to the base; the ACH subclasses call ConvertArray on the
		/// base's ruleValidator in InitializeFields.
		/// </summary>
		public DomesticFormatValidator()
			: base(new RuleValidator())
		{
		}

		#endregion

		#region Fields

		/// <summary>
		/// Allowed values that the rules test membership against. The base fills each array with
		/// every value of its enum, and the ACH subclasses overwrite the method, charges, purpose
		/// and reminder arrays with narrower sets.
		/// </summary>
		protected DomesticMethodOfPayment[] methodsOfPayment;
		protected DomesticAllocationOfCharges[] allocationOfCharges;
		protected bool useNonResidentFlagsForCountryCodeEconomicType;
		/// <summary>
		/// Length limit passed to DomesticReason1Validation; it is set to 35 here and the shown
		/// subclasses do not change it.
		/// </summary>
		protected short reasonLine1Length;

		#endregion

		/// <summary>
		/// Initializes the fields.
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			reasonLine1Length = 35;
			useNonResidentFlagsForCountryCodeEconomicType = false;
			// Enum.GetValues returns an array of the enum type itself, so the as-cast yields the
			// full set, for example every DomesticMethodOfPayment value.
			methodsOfPayment = Enum.GetValues(typeof(DomesticMethodOfPayment)) as DomesticMethodOfPayment[];
			allocationOfCharges = Enum.GetValues(typeof(DomesticAllocationOfCharges)) as DomesticAllocationOfCharges[];
			purposeTypes = Enum.GetValues(typeof(PurposeType)) as PurposeType[];
			reminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
			// Bank reminder modes keep the full ReminderMode set even in the ACH subclasses, which
			// only narrow reminderModes.
			bankReminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
		}

		public override void Dispose()
		{
			// Each rules object is disposed and its field cleared, so a later property read builds
			// a new object instead of returning a disposed one.
			if (domesticRules != null)
			{
				domesticRules.Dispose();
				domesticRules = null;
			}

			if (externalRules != null)
			{
				externalRules.Dispose();
				externalRules = null;
			}

			base.Dispose();
		}

		/// <summary>
		/// Initializes the rules.
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			// The first argument groups each rule by number; a subclass adds more rules to these
			// groups after calling this base method.
			AddCheckRule(10, ReferenceLengthValidation);

			AddCheckRule(20, MethodOfPaymentValidation);
			AddCheckRule(20, DisbursementFlagValidation);
			AddCheckRule(20, PurposeValidation);

			AddCheckRule(40, PayeeReminderModeValidation);
			AddCheckRule(40, PayeeBankReminderModeValidation);
		}

		#region Properties

		/// <summary>
		/// Gets the domestic rules.
		/// </summary>
		/// <value>
		/// The domestic rules.
		/// </value>
		public DomesticFormatRules<IDomesticTransfer> DomesticRules
		{
			// Created on first read with the current ForGUIonly value; later changes reach it
			// through SetForGUIonly.
			get { return domesticRules ?? (domesticRules = new DomesticFormatRules<IDomesticTransfer>(ForGUIonly)); }
		}

		public PaymentExternalRules<IDomesticTransfer> ExternalRules
		{
			get { return externalRules ?? (externalRules = new PaymentExternalRules<IDomesticTransfer>()); }
		}

		public DomesticMethodOfPayment[] MethodsOfPayment
		{
			get { return methodsOfPayment; }
		}

		public DomesticAllocationOfCharges[] AllocationOfCharges
		{
			get { return allocationOfCharges; }
		}

		public short ReasonLine1Length
		{
			get { return reasonLine1Length; }
		}

		public bool UseNonResidentFlagsForCountryCodeEconomicType
		{
			get { return useNonResidentFlagsForCountryCodeEconomicType; }
		}

		#endregion

		protected override void SetForGUIonly(bool value)
		{
			base.SetForGUIonly(value);

			// Only an existing rules object needs updating here; one created later takes the value
			// from its constructor.
			if (domesticRules != null)
			{
				domesticRules.ForGUIonly = value;
			}
		}

		/// <summary>
		/// Starts the check.
		/// </summary>
		/// <param name="transfer">The transfer.</param>
		public override void StartCheck(IDomesticTransfer transfer)
		{
			// Reading the properties creates both rules objects if EndCheck cleared them, so each
			// check starts on a new pair, and both are started before base.StartCheck.
			ExternalRules.StartCheck(transfer);
			DomesticRules.StartCheck(transfer);

			base.StartCheck(transfer);
		}

		/// <summary>
		/// End Check
		/// </summary>
		public override void EndCheck()
		{
			if (externalRules != null)
			{
				externalRules.EndCheck();
				externalRules = null;
			}

			if (domesticRules != null)
			{
				// The property returns the same object here because the field was just tested
				// non-null.
				DomesticRules.EndCheck();
				domesticRules = null;
			}

			base.EndCheck();
		}

		#region Rules

		public bool PayerPayeeCountriesDifferentValidation()
		{
			// Ordinal comparison is case-sensitive, so "de" and "DE" count as different and add a
			// warning.
			if (string.CompareOrdinal(Transfer.PayerCountryCode, Transfer.PayeeCountryCode) != 0)
			{
				Transfer.AddWarning("Payer and Payee countries are different");
				return false;
			}

			return true;
		}

		protected bool MethodOfPaymentValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}

			// The negated membership test is passed with a label, so an allowed value such as any
			// entry of MethodsOfPayment gives a false condition.
			return ConditionValidation(!IsIn<DomesticMethodOfPayment>(Transfer.MethodOfPayment, MethodsOfPayment), "Payment mode");
		}

		protected bool DisbursementFlagValidation()
		{
			// Delegates to the rules object opened by StartCheck and passes the variant's allowed
			// charge allocations.
			return DomesticRules.AllocationOfChargesValidation(AllocationOfCharges);
		}

		protected bool PayeeReminderModeValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}

			return ConditionValidation(!IsIn<ReminderMode>(Transfer.PayeeReminderMode, ReminderModes), "Payee reminder mode");
		}

		protected bool PayeeBankReminderModeValidation()
		{
			if (ForGUIonly)
			{
				return true;
			}

			// Tested against BankReminderModes, which holds the full ReminderMode set.
			return ConditionValidation(!IsIn<ReminderMode>(Transfer.PayeeBankReminderMode, BankReminderModes), "Payee reminder mode");
		}

		protected bool CurrencyCodeValidation()
		{
			// Checks the transfer currency against the branch country currency and its in/out type
			// through TransferService; a failure adds one warning and returns false.
			if (!TransferService.CurrencyValidation(Transfer.BranchCountryCurrencyCode, Transfer.CurrencyCode, Transfer.BranchCountryCurrencyInOutType))
			{
				Transfer.AddWarning("Invalid currency");
				return false;
			}

			return true;
		}

		public bool PurposeValidation()
		{
			return DomesticRules.PurposeValidation(PurposeTypes);
		}

		protected bool DomesticCountryCodeEconomicTypeValidation()
		{
			// With the base setting of false, the flag passed alongside PayeeIsNonResident is
			// false for every shown validator.
			return ExternalRules.CountryCodeEconomicTypeValidation(UseNonResidentFlagsForCountryCodeEconomicType, Transfer.PayeeIsNonResident);
		}

		protected bool Reason1Validation()
		{
			if (ForGUIonly)
			{
				return true;
			}

			// Uses the 35-character limit held in ReasonLine1Length.
			return DomesticRules.DomesticReason1Validation(ReasonLine1Length);
		}

		protected bool InvoicesValidation()
		{
			// External invoice checks run first; a failure there returns false without reaching
			// the Line7 check.
			if (!ExternalRules.InvoicesValidation(Transfer.Invoices))
			{
				return false;
			}

			// A maximum length of 0 means any text in Line7 fails this rule.
			if (Transfer.Invoices.Line7.IsStringTooLong(0))
			{
				Transfer.AddWarning("The Invoice should be empty");
				return false;
			}

			return true;
		}

		public override bool FreeTextValidation()
		{
			// The same "should be empty" warning is added whether the base check failed or
			// FreeText3 holds text. For example, if the base passes and FreeText3 is "x", one
			// warning is added and the result is false.
			if (!base.FreeTextValidation() || Transfer.FreeText3.IsStringTooLong(0))
			{
				Transfer.AddWarning("The Free text should be empty");
				return false;
			}

			return true;
		}

		#endregion Rules
	}

	/// <summary>
	/// ACH CCDP variant: narrows the allowed values and adds applicant, branch, currency, reason,
	/// flag, free text, invoice and country code rules. Unlike the other three variants, it
	/// registers no BankReminderFlagComboTextValidation.
	/// </summary>
	internal class Domestic_ACH_CCDP_FormatValidator : DomesticFormatValidator
	{
		/// <summary>
		/// Initializes the fields.
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			// Base InitializeFields runs first, so these assignments replace the full sets;
			// ConvertArray maps the variant enum's values onto the shared enum type.
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_ACH_CCDP, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_ACH_CCDP));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_ACH_CCDP, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_ACH_CCDP));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_ACH_CCDP, PurposeType>(typeof(Purpose_Dom_ACH_CCDP));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_ACH_CCDP, ReminderMode>(typeof(ReminderMode_Dom_ACH_CCDP));
		}

		/// <summary>
		/// Initializes the rules.
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

			AddCheckRule(20, CurrencyCodeValidation);
			// The rules on DomesticRules read the property when they run, so they use the rules
			// object of the current check.
			AddCheckRule(20, () => DomesticRules.Reason3ACHValidation());

			AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
			AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
			AddCheckRule(40, FreeTextValidation);

			// Groups 30 and 60 are added after the group 40 rules in this method.
			AddCheckRule(30, InvoicesValidation);
			AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
		}
	}

	/// <summary>
	/// ACH CCD variant: has the same rules as CCDP plus BankReminderFlagComboTextValidation, with
	/// its own narrowed value arrays.
	/// </summary>
	internal class Domestic_ACH_CCD_FormatValidator : DomesticFormatValidator
	{
		/// <summary>
		/// Initializes the fields.
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_ACH_CCD, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_ACH_CCD));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_ACH_CCD, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_ACH_CCD));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_ACH_CCD, PurposeType>(typeof(Purpose_Dom_ACH_CCD));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_ACH_CCD, ReminderMode>(typeof(ReminderMode_Dom_ACH_CCD));
		}

		/// <summary>
		/// Initializes the rules.
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

			AddCheckRule(20, CurrencyCodeValidation);
			AddCheckRule(20, () => DomesticRules.Reason3ACHValidation());

			AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
			AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
			AddCheckRule(40, FreeTextValidation);

			AddCheckRule(30, InvoicesValidation);
			AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
		}
	}

	/// <summary>
	/// ACH CTX variant: has the same rules as CCD, with its value arrays narrowed by the CTX enums.
	/// </summary>
	internal class Domestic_ACH_CTX_FormatValidator : DomesticFormatValidator
	{
		/// <summary>
		/// Initializes the fields.
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_ACH_CTX, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_ACH_CTX));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_ACH_CTX, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_ACH_CTX));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_ACH_CTX, PurposeType>(typeof(Purpose_Dom_ACH_CTX));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_ACH_CTX, ReminderMode>(typeof(ReminderMode_Dom_ACH_CTX));
		}

		/// <summary>
		/// Initializes the rules.
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

			AddCheckRule(20, CurrencyCodeValidation);
			AddCheckRule(20, () => DomesticRules.Reason3ACHValidation());

			AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
			AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
			AddCheckRule(40, FreeTextValidation);

			AddCheckRule(30, InvoicesValidation);
			AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
		}
	}

	/// <summary>
	/// ACH PPD variant: has the same rules as CCD, with its value arrays narrowed by the PPD enums.
	/// </summary>
	internal class Domestic_ACH_PPD_FormatValidator : DomesticFormatValidator
	{
		/// <summary>
		/// Initializes the fields.
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();

			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_ACH_PPD, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_ACH_PPD));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_ACH_PPD, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_ACH_PPD));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_ACH_PPD, PurposeType>(typeof(Purpose_Dom_ACH_PPD));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_ACH_PPD, ReminderMode>(typeof(ReminderMode_Dom_ACH_PPD));
		}

		/// <summary>
		/// Initializes the rules.
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, ApplicantAndPayerValidation);
			AddCheckRule(10, DebitAccountIDIssuingBranchValidation);

			AddCheckRule(20, CurrencyCodeValidation);
			AddCheckRule(20, () => DomesticRules.Reason3ACHValidation());

			AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
			AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
			AddCheckRule(40, () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule(40, () => DomesticRules.ExclusiveSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.ContractSettlementFlagValidation());
			AddCheckRule(40, () => DomesticRules.IntercompanyFlagValidation());
			AddCheckRule(40, () => DomesticRules.PriorityFlagValidation());
			AddCheckRule(40, FreeTextValidation);

			AddCheckRule(30, InvoicesValidation);
			AddCheckRule(60, DomesticCountryCodeEconomicTypeValidation);
		}
	}
}
