/*
 * Narrows the generic international validator to the AEB34-12 format. It swaps the base's full
 * enum lists for the values of the AEB34-12 enums and sets a 16-character reference length. It
 * adds account, BIC, currency and reminder rules to those the base already registered. The rules
 * run against the Transfer set by StartCheck. AccountFormatTypeValidation adds one warning to the
 * transfer for each failed condition and returns false if any of them failed.
 */
using System;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CountryManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators
{
	/// <summary>
	/// Implements the migration format AEB34-12 of international transfers.
	/// </summary>
	internal class International_AEB34_12_FormatValidator : InternationalFormatValidator
	{
		#region Fields
		/// <summary>
		/// Initializes all property values
		/// </summary>
		protected override void InitializeFields()
		{
			// The base runs first so that the assignments below overwrite the lists it filled with
			// every enum value. bankReminderModes is not reassigned here, so it still holds every
			// ReminderMode value.
			base.InitializeFields();
			referenceLength = 16;

			// ConvertArray maps the values of each AEB34-12 enum onto the generic enum, so the
			// base rules that receive these arrays see only the values this format defines.
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Int_AEB34_12, InternationalMethodOfPayment>(typeof(MethodOfPayment_Int_AEB34_12));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Int_AEB34_12, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Int_AEB34_12));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Int_AEB34_12, PurposeType>(typeof(Purpose_Int_AEB34_12));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Int_AEB34_12, ReminderMode>(typeof(ReminderMode_Int_AEB34_12));
		}

		/// <summary>
		/// Initializes Rule Collection
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();

			AddCheckRule(10, AccountFormatTypeValidation);
			// A lambda reads ExternalRules each time the rule runs. A method group would bind to
			// one rules object, but EndCheck disposes of that object and the lazy getter builds a
			// new one for the next transfer.
			AddCheckRule(10, () => ExternalRules.IssuingBranchBICcodeSEPAValidation());
			AddCheckRule(10, () => ExternalRules.CreditAccountBICcodeSEPAValidation());

			AddCheckRule(20, () => ExternalRules.CurrencyCodeSEPAValidation());

			AddCheckRule(40, () => InternationalRules.ReminderFlagComboTextValidation());
			AddCheckRule(40, () => InternationalRules.BankReminderFlagComboTextValidation());
		}
		#endregion

		#region Account Format Type Validation
    /// <summary>
    /// Checks the consistency of accounts format type (IBAN).
    /// The payee BIC code is mandatory and the payee country must be included in the SEPA zone.
    /// - Payer Country Code <> Payee Country Code : Debit & credit should be IBAN (BafItemType.IBAN = 2 )
    /// <returns>true when validation is successful, false otherwise.</returns>
    /// </summary>
		public bool AccountFormatTypeValidation()
		{
            string payerCountryCode = Transfer.PayerCountryCode;
            string payeeCountryCode;

            // Every check below runs even after a failure, so all problems are reported as
            // warnings in one pass. result only ever moves from true to false.
            bool result = true;

            if (Transfer.THPOccasionalFlag)
            {
                // The cast requires the transfer to be the concrete InternationalTransfer class.
                // For an occasional third party, the payee country and BIC come from the
                // occasional entity's bank data instead of the transfer's payee fields.
                OccasionalThirdParty occasionalThirdParty = ((InternationalTransfer)Transfer).OccasionalEntity;
                payeeCountryCode = occasionalThirdParty.BankAddress.CountryCode;
				
                if(String.IsNullOrEmpty(occasionalThirdParty.BankBICCode))
				{
					Transfer.AddWarning("Payee BIC code is mandatory");
                    result = false;
				}
            }
			else
            {
                payeeCountryCode = Transfer.PayeeCountryCode;
				
				if(String.IsNullOrEmpty(Transfer.PayeeBankBICCode))
				{
					Transfer.AddWarning("Payee BIC code is mandatory");
                    result = false;
				}
			}

			if(!CountryManager.Instance.IsSEPACountry(payeeCountryCode))
			{
				Transfer.AddWarning("Payee country must be included in SEPA Zone");
				result = false;
			}

            // This is an ordinal string comparison. Payer "ES" with payee "FR" demands IBAN on
            // both accounts, while equal codes skip both format checks.
            if (payerCountryCode != payeeCountryCode)
            {
                if (Transfer.DebitAccountIDtype != BafItemType.IBAN)
                {
                    Transfer.AddWarning("Invalid Format type of Debit Account Id");
                    result = false;
                }

                if (Transfer.CreditAccountIDtype != BafItemType.IBAN)
                {
                    Transfer.AddWarning("Invalid Format type of Credit Account Id");
                    result = false;
                }
            }

			return result;
		}
		#endregion
	}
}
