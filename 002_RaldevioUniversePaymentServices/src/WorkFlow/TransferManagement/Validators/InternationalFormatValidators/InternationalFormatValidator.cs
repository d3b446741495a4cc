using System;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators
{
	/// <summary>
	/// Implements the generic formatting validation of international transfers.
	/// </summary>
	internal class InternationalFormatValidator : TypedPaymentBaseFormatValidator<IInternationalTransfer>
	{
		#region Rules
		#region External rules
		/// <summary>
		/// Specific rules (external) for entity validation
		/// </summary>
		private PaymentExternalRules<IInternationalTransfer> externalRules;

		/// <summary>
		/// Specific rules (international) for entity validation
		/// </summary>
		private PaymentInternationalRules<IInternationalTransfer> internationalRules;

		/// <summary>
		/// Specific rules (external) for entity validation
		/// </summary>
		public PaymentExternalRules<IInternationalTransfer> ExternalRules
		{
			get
			{
				if (externalRules == null)
				{
					externalRules = new PaymentExternalRules<IInternationalTransfer>();
				}
				return externalRules;
			}
		}

		/// <summary>
		/// Specific rules (international) for entity validation
		/// </summary>
		public PaymentInternationalRules<IInternationalTransfer> InternationalRules
		{
			get
			{
				if (internationalRules == null)
				{
					internationalRules = new PaymentInternationalRules<IInternationalTransfer>();
				}
				return internationalRules;
			}
		}
		#endregion
		#endregion

		#region Fields
		/// <summary>
		/// Available list of methods of payment.
		/// </summary>
		protected InternationalMethodOfPayment[] methodsOfPayment;

		/// <summary>
		/// Available list of allocation of charges.
		/// </summary>
		protected InternationalAllocationOfCharges[] allocationOfCharges;

		/// <summary>
		/// Available list of methods of payment.
		/// </summary>
		public InternationalMethodOfPayment[] MethodsOfPayment
		{
			get
			{
				return methodsOfPayment;
			}
		}

		/// <summary>
		/// Available list of allocation of charges.
		/// </summary>
		public InternationalAllocationOfCharges[] AllocationOfCharges
		{
			get
			{
				return allocationOfCharges;
			}
		}
		#endregion

		#region StaFT/EndFT methods
		/// <summary>
		/// Creates a new International format validator.
		/// </summary>
		public InternationalFormatValidator()
			: base(new RuleValidator())
		{
		}

		public override void Dispose()
		{
			// The backing fields are tested directly so that disposing does not create rule sets
			// that were never used.
			if (externalRules != null)
			{
				externalRules.Dispose();
				externalRules = null;
			}
			if (internationalRules != null)
			{
				internationalRules.Dispose();
				internationalRules = null;
			}
			base.Dispose();
		}

		/// <summary>
		/// Initializes all property values
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();
			// Every list starts as all values of its enum, so a format that does not narrow a list
			// accepts any value; derived formats overwrite these after calling this base.
			methodsOfPayment = Enum.GetValues(typeof(InternationalMethodOfPayment)) as InternationalMethodOfPayment[];
			allocationOfCharges = Enum.GetValues(typeof(InternationalAllocationOfCharges)) as InternationalAllocationOfCharges[];
			purposeTypes = Enum.GetValues(typeof(PurposeType)) as PurposeType[];
            reminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
            // Bank reminder modes are filled from the same enum as reminder modes; the format
            // validators narrow only reminderModes, so the bank list keeps every ReminderMode
            // value.
            bankReminderModes = Enum.GetValues(typeof(ReminderMode)) as ReminderMode[];
		}

		/// <summary>
		/// Initializes Rule Collection
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			// The first argument groups the rules; the derived formats add their own rules with
			// 10, 20, 40 and 60 next to these.
			AddCheckRule(20, MethodOfPaymentValidation);
			AddCheckRule(20, DisbursementFlagValidation);
			AddCheckRule(20, PurposeValidation);
			AddCheckRule(40, PayeeReminderModeValidation);
			AddCheckRule(40, PayeeBankReminderModeValidation);
		}

		/// <summary>
		/// Starts the check of the given transfer.
		/// </summary>
		/// <param name="transfer">The transfer to check.</param>
		public override void StartCheck(IInternationalTransfer transfer)
		{
			// Both rule sets are created on first use here and bound to this transfer before the
			// base check starts.
			ExternalRules.StartCheck(transfer);
			InternationalRules.StartCheck(transfer);
			base.StartCheck(transfer);
		}

		/// <summary>
		/// Ends the check of the current transfer.
		/// </summary>
		public override void EndCheck()
		{
			// The rule sets are dropped after each check, so the next StartCheck builds fresh ones
			// through the lazy getters.
			if (externalRules != null)
			{
				externalRules.EndCheck();
				externalRules = null;
			}
			if (internationalRules != null)
			{
				internationalRules.EndCheck();
				internationalRules = null;
			}
			base.EndCheck();
		}
		#endregion

		#region Method of payment validation
		/// <summary>
		/// Checks the consistency of the method of payment.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool MethodOfPaymentValidation()
		{
			return InternationalRules.MethodOfPaymentValidation(ForGUIonly, methodsOfPayment);
		}
		#endregion

		#region Purpose type validation
		/// <summary>
		/// Checks the consistency of the purpose type.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		public bool PurposeValidation()
		{
			return InternationalRules.PurposeValidation(ForGUIonly, purposeTypes);
		}
		#endregion

		#region Allocation of charges validation
		/// <summary>
		/// Checks that the mandatory indicator for allocation of charges is set.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		public bool DisbursementFlagValidation()
		{
			return InternationalRules.DisbursementFlagValidation(ForGUIonly, allocationOfCharges);
		}
		#endregion

		#region Reminder mode

		/// <summary>
		/// Checks the consistency of the reminder mode.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool PayeeReminderModeValidation()
		{
			// Reminder modes are only checked for a real file run; a check made for the screen
			// always passes.
			if (ForGUIonly)
			{
				return true;
			}

            return ConditionValidation(!IsIn(Transfer.PayeeReminderMode, ReminderModes), "Payee reminder mode");
		}

        /// <summary>
		/// Checks the consistency of the bank reminder mode.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
        protected bool PayeeBankReminderModeValidation()
        {
            if (ForGUIonly)
            {
                return true;
            }

            // The bank mode is checked against BankReminderModes but reports the same label as the
            // payee mode, so both failures read alike.
            return ConditionValidation(!IsIn(Transfer.PayeeBankReminderMode, BankReminderModes), "Payee reminder mode");
        }
		#endregion

		#region Payer = Applicant check

		protected bool DebitAccountIDIssuingBranchValidation()
		{
            return TypedPaymentBaseValidator<ITypedPaymentBaseEntity>.DebitAccountIDIssuingBranchValidation(Transfer);
		}

		protected bool EqualIssuingBranchDebitAccountIDBranchValidation()
		{
			// A blank issuing branch or debit account branch skips the comparison; only two
			// filled, ordinally different codes give a warning.
			if (!String.IsNullOrEmpty(Transfer.IssuingBranch) && !String.IsNullOrEmpty(Transfer.DebitAccountBranchCode) && String.CompareOrdinal(Transfer.IssuingBranch, Transfer.DebitAccountBranchCode) != 0)
			{
				Transfer.AddWarning("Issuing Branch should be equal to Debit account Branch in case of Applicant = Payor");
				return false;
			}
			return true;
		}

		protected bool EqualApplicantPayorIssuingBranchValidation()
		{
			// The branch equality is enforced only when the company is the applicant, that is when
			// applicant and payor are the same.
			if (!Transfer.CompanyCode.IsEqualTo(Transfer.ApplicantCode))
			{
				return true;
			}
            return EqualIssuingBranchDebitAccountIDBranchValidation();
		}
		#endregion

		#region Currency buy validation
		/// <summary>
		/// Checks that the mandatory indicator for currency buy is set if its text is filled in.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool CurrencyBuyFlagAndTextValidation()
		{
			return FlagAndTextValidation(Transfer.CurrencyBuyFlag, Transfer.CurrencyBuyReference, "Currency buy reference");
		}
		#endregion

		#region Invoices and direct validations
		/// <summary>
		/// Checks the validity of the invoice indicator. It must be either R, N or W.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool InvoicesValidation()
		{
			return ExternalRules.InvoicesValidation(Transfer.Invoices);
		}
		#endregion

		#region Beneficiary and Payee check
		/// <summary>
		/// Checks the consistency of the beneficiary and payee: both should be equal.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool BeneficiaryPayeeValidation()
		{
			// For occasional third parties there is no code to compare, so the descriptions are
			// compared; otherwise the third party codes must match.
			if (Transfer.BeneficiaryTHPOccasionalFlag || Transfer.THPOccasionalFlag)
			{
				if (!Transfer.BeneficiaryDescription.IsEqualTo(Transfer.PayeeDescription))
				{
					Transfer.AddWarning("The Beneficiary and Payee are not identical");
					return false;
				}
			}
			else if (!Transfer.THPBeneficiaryCode.IsEqualTo(Transfer.THPPayeeCode))
			{
				Transfer.AddWarning("The Beneficiary and Payee are not identical");
				return false;
			}
			return true;
		}
		#endregion

		#region Economic and Country code validation
		/// <summary>
		/// Checks the consistency of the economic type.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool EconomicTypeValidation()
		{
			return EconomicTypeValidation(Transfer.PayeeAccountBranchCountry);
		}

		/// <summary>
		/// Checks the validity of the country code.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected bool CountryCodeValidation()
		{
			return CountryCodeValidation(Transfer.PayeeAccountBranchCountry);
		}
		#endregion

		/// <summary>
		/// Checks if the amount is superior to the minimum amount (0.001 unit) or not.
		/// </summary>
		/// <returns>true when validation is successful, false otherwise.</returns>
		protected virtual bool AmountMinValueValidation()
		{
			// Like the reminder checks, the amount minimum is skipped for screen-only checks.
			if (ForGUIonly)
			{
				return true;
			}

			// The minimum is built as decimal(1, 0, 0, false, 3), which is 1 scaled by 10^-3, that
			// is 0.001.
			return TransferService.AmountMinValueValidation(Transfer.Amount, new decimal(1, 0, 0, false, 3), Transfer, "Transaction amount");
		}
	}
}
