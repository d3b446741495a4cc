/*
 * Sets up the SCTDOM domestic format, which is a SEPA credit transfer inside one country.
 * InitializeFields narrows the accepted value sets to the SCTDOM enums and sets a 35-character
 * reference. InitializeRules registers the SEPA checks for account format, branch country, BIC
 * code, party description and currency, most of them from ExternalRules. Two local checks add
 * warnings to the Transfer: one when the credit-side branch countries differ, and one when the
 * invoice lines break a layout rule.
 */
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
	internal class Domestic_SCTDOM_FormatValidator : DomesticFormatValidator
	{
		protected override void InitializeFields()
		{
			base.InitializeFields();

			// SCTDOM allows 35-character references, against 8 for CIRI128.
			referenceLength = 35;
			// Accepted values come from the SCTDOM-specific enums, each converted into the shared
			// domain type.
			methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Dom_SCTDOM, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_SCTDOM));
			allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Dom_SCTDOM, Services.CommonElements.DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_SCTDOM));
			purposeTypes = ruleValidator.ConvertArray<Purpose_Dom_SCTDOM, PurposeType>(typeof(Purpose_Dom_SCTDOM));
			reminderModes = ruleValidator.ConvertArray<ReminderMode_Dom_SCTDOM, ReminderMode>(typeof(ReminderMode_Dom_SCTDOM));
		}

		protected override void InitializeRules()
		{
			base.InitializeRules();

			// Most Required rules come from ExternalRules. Only the branch-countries check is
			// local to this class.
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.ReferenceRequiredValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.DebitAccountFormatTypeSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.CreditAccountFormatTypeSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), CreditAccountBranchCountriesSEPAValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.DebitAccountBranchCountrySEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.CreditAccountBranchCountrySEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.DebitAccountBICcodeSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.IssuingBranchBICcodeSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.PayerDescriptionSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.PayeeDescriptionSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.CreditAccountBICcodeSEPAValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Required), () => ExternalRules.ApplicantDescriptionSEPAValidation());
			// Currency is the only Mandatory check registered here, and it is SEPA-specific.
			AddCheckRule((short)(RuleCategoryOrdinal.Mandatory), () => ExternalRules.CurrencyCodeSEPAValidation());
			// FreeTextValidation is overridden in the treasury validator below, but here it
			// resolves to the DomesticFormatValidator chain.
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), FreeTextValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), InvoicesSEPAValidation);
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.BeneficiaryIDRequiredFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.ReminderFlagValidation());
			AddCheckRule((short)(RuleCategoryOrdinal.Optional), () => DomesticRules.BankReminderFlagComboTextValidation());
		}

		/// <summary>
		/// A domestic SEPA transfer must stay inside one country. When ExternalRules reports that
		/// the credit-side branch countries differ, this check records a warning and fails.
		/// </summary>
		protected bool CreditAccountBranchCountriesSEPAValidation()
		{
			if (ExternalRules.CreditAccountBranchCountriesAreDifferent())
			{
				((IEntityValidation)Transfer).AddWarning("SEPA domestic credit transfer is allowed inside one country");
				return false;
			}
			return true;
		}

		protected bool InvoicesSEPAValidation()
		{
			var Invoices = Transfer.Invoices;
			// Fails, with a warning, when lines 6 and 7 are both filled and line 6 is longer than 5
			// characters.
			if (!string.IsNullOrEmpty(Invoices.Line6) && !string.IsNullOrEmpty(Invoices.Line7))
			{
				if (Invoices.Line6.Length > 5 && Invoices.Line7.Length > 0)
				{
					((IEntityValidation)Transfer).AddWarning("Invalid length of Invoices");
					return false;
				}
			}
			return true;
		}
	}
}
