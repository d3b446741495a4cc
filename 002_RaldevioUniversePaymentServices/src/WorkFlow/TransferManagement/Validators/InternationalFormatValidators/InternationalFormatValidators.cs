/*
 * Defines six format-specific validators for international transfers (PAYORD, DTAZV, MT101, RFT,
 * SCTINT and XML), each derived from InternationalFormatValidator. Each class overrides
 * InitializeFields to load the value sets its format allows, and InitializeRules to register
 * priority-tagged check rules through AddCheckRule. Both overrides call the base method first and
 * then overwrite fields or append rules, so base defaults and base rules stay in effect unless
 * replaced. Every rule is a parameterless method returning bool, and the checks defined here add a
 * warning to Transfer before returning false. DTAZV, RFT, SCTINT and XML also define checks of
 * their own.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using StringLines2 = Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines2;
using StringLines3 = Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines3;
using StringLines6 = Raldevio.Universe.Payment.Core.Services.CommonElements.StringLines6;

// ReSharper disable once CheckNamespace
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators
{
    /// <summary>
    /// PAYORD configuration: uses the interchange-issuer form of the applicant/payer check, adds
    /// the beneficiary-ID, exclusive-settlement and priority flag rules, and registers no country
    /// code rule.
    /// </summary>
    internal class International_PAYORD_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator

        protected override void InitializeFields()
        {
            // Runs first so the base defaults exist and the four assignments below replace them
            // rather than being overwritten by the base.
            base.InitializeFields();

            // ConvertArray takes the PAYORD-specific enum type and converts its values into the
            // shared InternationalMethodOfPayment type, so shared rules can test this format's
            // set; the next three lines do the same for charges, purposes and reminder modes.
            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_PAYORD, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_PAYORD));
            this.allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.Formats.AllocationOfCharges_Int_PAYORD, InternationalAllocationOfCharges>(typeof(Services.CommonElements.Formats.AllocationOfCharges_Int_PAYORD));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_PAYORD, PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_PAYORD));
            this.reminderModes = ruleValidator.ConvertArray<Services.CommonElements.Formats.ReminderMode_Int_PAYORD, ReminderMode>(typeof(Services.CommonElements.Formats.ReminderMode_Int_PAYORD));
        }


        protected override void InitializeRules()
        {
            // Base rules are registered first; the calls below add to that list.
            base.InitializeRules();

            // Priority1 rules check issuing branch, debit account and applicant/payer consistency.
            AddCheckRule(Rule.Priority1, DebitAccountIDIssuingBranchValidation);
            AddCheckRule(Rule.Priority1, ApplicantAndPayerInterchangeIssuerFlagValidation);
            AddCheckRule(Rule.Priority1, EqualApplicantPayorIssuingBranchValidation);

            AddCheckRule(Rule.Priority2, CurrencyBuyFlagAndTextValidation);
            // The lambda reads InternationalRules each time the rule runs; a method group would
            // read the property once, at registration.
            AddCheckRule(Rule.Priority2, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ContractSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.NettingFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.PriorityFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.RTGSFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
            AddCheckRule(Rule.Priority4, InvoicesValidation);

            AddCheckRule(Rule.Priority6, EconomicTypeValidation);

        }
        #endregion Overrides of FormatValidator
    }

    /// <summary>
    /// DTAZV configuration: it defines residency-dependent economic type and country code checks,
    /// and adds the intercompany flag rule while omitting the priority flag rule.
    /// </summary>
    internal class International_DTAZV_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator

        protected override void InitializeFields()
        {
            // Called before the format's own value sets are assigned, for the same reason as in
            // the other validators.
            base.InitializeFields();

            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_DTAZV, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_DTAZV));
            this.allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.Formats.AllocationOfCharges_Int_DTAZV, InternationalAllocationOfCharges>(typeof(Services.CommonElements.Formats.AllocationOfCharges_Int_DTAZV));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_DTAZV, PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_DTAZV));
            this.reminderModes = ruleValidator.ConvertArray<Services.CommonElements.Formats.ReminderMode_Int_DTAZV, ReminderMode>(typeof(Services.CommonElements.Formats.ReminderMode_Int_DTAZV));
        }


        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(Rule.Priority1, DebitAccountIDIssuingBranchValidation);
            // DTAZV and RFT use these applicant/payer, issuing-branch and beneficiary checks in
            // place of the PAYORD variants.
            AddCheckRule(Rule.Priority1, ApplicantAndPayerValidation);
            AddCheckRule(Rule.Priority1, EqualIssuingBranchDebitAccountIDBranchValidation);
            AddCheckRule(Rule.Priority1, BeneficiaryPayeeValidation);

            AddCheckRule(Rule.Priority2, CurrencyBuyFlagAndTextValidation);
            AddCheckRule(Rule.Priority2, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ContractSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.IntercompanyFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.NettingFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.RTGSFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
            AddCheckRule(Rule.Priority4, InvoicesValidation);

            AddCheckRule(Rule.Priority6, EconomicTypeValidation);
            // Country code checks are only applied for DTAZV, MT101 and RFT in this list.
            AddCheckRule(Rule.Priority6, CountryCodeValidation);

        }

        /// <summary>
        /// Passes at once when payee and payer have the same non-resident flag; only when they
        /// differ, such as a non-resident payee paid by a resident payer, does the result come from
        /// ExternalRules.EconomicCodeRequiredValidation. Each explicit cast throws
        /// InvalidCastException if Transfer doesn't implement that interface.
        /// </summary>
        protected bool EconomicTypeValidation()
        {
            // ReSharper disable once CSharpWarnings::CS1690
            return
               // ReSharper disable once PossibleInvalidCastException
                ((IPaymentExternalBaseEntity)Transfer).PayeeIsNonResident == ((IPaymentBaseEntity)Transfer).PayerIsNonResident ||
                ExternalRules.EconomicCodeRequiredValidation();
        }

        /// <summary>
        /// Country code is only demanded for cross-border cases, using the same residency
        /// comparison as EconomicTypeValidation.
        /// </summary>
        protected bool CountryCodeValidation()
        {
            // Starts true so that transfers where both parties share residency pass without any
            // check.
            var result = true;
            if (((IPaymentExternalBaseEntity)Transfer).PayeeIsNonResident != ((IPaymentBaseEntity)Transfer).PayerIsNonResident)
            {
                // Requires a non-empty country code, using "Country" as the field label.
                result = StringRequiredValidation(((IPaymentBaseEntity)Transfer).CountryCode, "Country");
                // ReSharper disable once InvertIf
                if (result && ExternalRules.AreInternationalCountryCodesDifferent())
                {
                    // Reached only when the country code is present, because && skips the
                    // comparison once result is false; a mismatch reported by
                    // AreInternationalCountryCodesDifferent then fails the rule with this warning.
                    Transfer.AddWarning("The Country is not correct");
                    result = false;
                }
            }

            return result;
        }
        #endregion Overrides of FormatValidator
    }

    /// <summary>
    /// MT101 configuration: only two Priority1 rules, no applicant/payer or beneficiary checks, and
    /// the transaction-currency amount rule is registered before the currency-buy rule.
    /// </summary>
    internal class International_MT101_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator

        protected override void InitializeFields()
        {
            base.InitializeFields();

            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_MT101, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_MT101));
            this.allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.Formats.AllocationOfCharges_Int_MT101, InternationalAllocationOfCharges>(typeof(Services.CommonElements.Formats.AllocationOfCharges_Int_MT101));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_MT101, PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_MT101));
            this.reminderModes = ruleValidator.ConvertArray<Services.CommonElements.Formats.ReminderMode_Int_MT101, ReminderMode>(typeof(Services.CommonElements.Formats.ReminderMode_Int_MT101));
        }


        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(Rule.Priority1, DebitAccountIDIssuingBranchValidation);
            AddCheckRule(Rule.Priority1, EqualApplicantPayorIssuingBranchValidation);

            AddCheckRule(Rule.Priority2, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());
            AddCheckRule(Rule.Priority2, CurrencyBuyFlagAndTextValidation);

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
            AddCheckRule(Rule.Priority4, InvoicesValidation);

            AddCheckRule(Rule.Priority6, EconomicTypeValidation);
            AddCheckRule(Rule.Priority6, CountryCodeValidation);

        }
        #endregion Overrides of FormatValidator
    }

    /// <summary>
    /// RFT configuration: the widest rule list here, and it swaps the flag-and-text currency-buy
    /// rule for a stricter local one.
    /// </summary>
    internal class International_RFT_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator

        protected override void InitializeFields()
        {
            base.InitializeFields();

            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_RFT, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_RFT));
            this.allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.Formats.AllocationOfCharges_Int_RFT, InternationalAllocationOfCharges>(typeof(Services.CommonElements.Formats.AllocationOfCharges_Int_RFT));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_RFT, PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_RFT));
            this.reminderModes = ruleValidator.ConvertArray<Services.CommonElements.Formats.ReminderMode_Int_RFT, ReminderMode>(typeof(Services.CommonElements.Formats.ReminderMode_Int_RFT));
        }


        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(Rule.Priority1, DebitAccountIDIssuingBranchValidation);
            AddCheckRule(Rule.Priority1, ApplicantAndPayerValidation);
            AddCheckRule(Rule.Priority1, EqualIssuingBranchDebitAccountIDBranchValidation);
            AddCheckRule(Rule.Priority1, BeneficiaryPayeeValidation);

            // Uses the local CurrencyBuyFlagValidation instead of
            // CurrencyBuyFlagAndTextValidation.
            AddCheckRule(Rule.Priority2, CurrencyBuyFlagValidation);
            AddCheckRule(Rule.Priority2, () => InternationalRules.AmountInTransactionCurrencyFlagValidation());

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            // The priority comes from the argument, so this rule is registered as Priority2 even
            // though it sits among the Priority4 calls.
            AddCheckRule(Rule.Priority2, Reason1RequiredValidation);
            AddCheckRule(Rule.Priority4, () => InternationalRules.BeneficiaryIDRequiredFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ExclusiveSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.ContractSettlementFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.IntercompanyFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.NettingFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.PriorityFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.RTGSFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
            AddCheckRule(Rule.Priority4, InvoicesValidation);

            AddCheckRule(Rule.Priority6, EconomicTypeValidation);
            AddCheckRule(Rule.Priority6, CountryCodeValidation);

        }

        /// <summary>
        /// Rejects any transfer whose CurrencyBuyFlag is set, without looking at any accompanying
        /// text, so for RFT a set flag always yields this warning and false.
        /// </summary>
        protected bool CurrencyBuyFlagValidation()
        {
            // ReSharper disable once PossibleInvalidCastException
            if (((IInternationalBaseEntity)Transfer).CurrencyBuyFlag)
            {
                Transfer.AddWarning("The Currency buy reference is not correct");
                return false;
            }

            return true;
        }
        #endregion Overrides of FormatValidator
    }

    /// <summary>
    /// SCTINT configuration: Priority1 is built from the SEPA checks in ExternalRules instead of
    /// the branch and applicant/payer rules, and invoices use a format-specific check.
    /// </summary>
    internal class International_SCTINT_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator

        protected override void InitializeFields()
        {
            base.InitializeFields();

            // Set after the base call so 35 replaces whatever length the base initialization
            // assigned.
            referenceLength = 35;
            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_SCTINT, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_SCTINT));
            this.allocationOfCharges = ruleValidator.ConvertArray<Services.CommonElements.Formats.AllocationOfCharges_Int_SCTINT, InternationalAllocationOfCharges>(typeof(Services.CommonElements.Formats.AllocationOfCharges_Int_SCTINT));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_SCTINT,PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_SCTINT));
            this.reminderModes = ruleValidator.ConvertArray<Services.CommonElements.Formats.ReminderMode_Int_SCTINT, ReminderMode>(typeof(Services.CommonElements.Formats.ReminderMode_Int_SCTINT));

        }


        protected override void InitializeRules()
        {
            base.InitializeRules();

            // SEPA checks cover the format type, branch country and BIC of both accounts, the
            // issuing branch BIC and the payer, payee and applicant descriptions.
            AddCheckRule(Rule.Priority1, () => ExternalRules.DebitAccountFormatTypeSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.DebitAccountBranchCountrySEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.CreditAccountFormatTypeSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.CreditAccountBranchCountrySEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.DebitAccountBICcodeSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.IssuingBranchBICcodeSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.PayerDescriptionSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.PayeeDescriptionSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.CreditAccountBICcodeSEPAValidation());
            AddCheckRule(Rule.Priority1, () => ExternalRules.ApplicantDescriptionSEPAValidation());

            AddCheckRule(Rule.Priority2, () => ExternalRules.CurrencyCodeSEPAValidation());
            // Amount and currency are checked at Priority2; no currency-buy or
            // transaction-currency flag rule is registered for this format.
            AddCheckRule(Rule.Priority2, AmountMinValueValidation);

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            // Replaces the shared InvoicesValidation for this format.
            AddCheckRule(Rule.Priority4, InvoicesValidationSCTINT);
            AddCheckRule(Rule.Priority4, () => InternationalRules.NettingFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.RTGSFlagValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BilateralInstructionFlagAndTextValidation());
        }
        /// <summary>
        /// Looks only at the sixth invoice line; the other lines are not examined by this method.
        /// </summary>
        protected bool InvoicesValidationSCTINT()
        {
            StringLines6 invoices = Transfer.Invoices;
            // Null or empty passes. Any text fails: "ABC" returns false without a warning, while
            // "ABCDEF" (six characters) adds the length warning and returns false.
            if (!string.IsNullOrEmpty(invoices.Line6))
            {
                if (invoices.Line6.Length > 5)
                {
                    Transfer.AddWarning("Invalid length of Invoices");
                }
                return false;
            }

            return true;
        }
        #endregion Overrides of FormatValidator
    }

    /// <summary>
    /// XML configuration: registers no Priority1 rules and adds its own rate and reason-length
    /// checks.
    /// </summary>
    internal class International_XML_FormatValidator : InternationalFormatValidator
    {
        #region Overrides of FormatValidator
        protected override void InitializeFields()
        {
            base.InitializeFields();

            referenceLength = 35;
            // Only payment methods and purposes are replaced; allocationOfCharges and
            // reminderModes keep the values set by the base initialization.
            this.methodsOfPayment = ruleValidator.ConvertArray<Services.CommonElements.Formats.MethodOfPayment_Int_XML, InternationalMethodOfPayment>(typeof(Services.CommonElements.Formats.MethodOfPayment_Int_XML));
            this.purposeTypes = ruleValidator.ConvertArray<Services.CommonElements.Formats.Purpose_Int_XML, PurposeType>(typeof(Services.CommonElements.Formats.Purpose_Int_XML));
        }


        protected override void InitializeRules()
        {
            base.InitializeRules();

            // All format-specific checks sit at Priority2 and Priority4.
            AddCheckRule(Rule.Priority2, AmountMinValueValidation);
            AddCheckRule(Rule.Priority2, RateValidation);
            AddCheckRule(Rule.Priority2, Reason4Validation);
            AddCheckRule(Rule.Priority2, CurrencyBuyFlagAndTextValidation);

            AddCheckRule(Rule.Priority4, () => InternationalRules.ReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, () => InternationalRules.BankReminderFlagComboTextValidation());
            AddCheckRule(Rule.Priority4, InvoicesValidation);
        }

        /// <summary>
        /// Only an exact zero rate fails; decimal comparison means 0.00 also counts as zero, while
        /// any non-zero rate, including a negative one, passes.
        /// </summary>
        public bool RateValidation()
        {
            if (((IEntityWithRate)Transfer).Rate == Decimal.Zero)
            {
                Transfer.AddWarning("The rate is not correct");
                return false;
            }

            return true;
        }

        protected bool Reason4Validation()
        {
            // ReSharper disable once PossibleInvalidCastException
            if (((IPaymentBaseEntity)Transfer).Reasons.Line1.IsStringTooLong(35) ||
                // ReSharper disable once PossibleInvalidCastException
                ((IPaymentBaseEntity)Transfer).Reasons.Line2.IsStringTooLong(35) ||
                // ReSharper disable once PossibleInvalidCastException
                ((IPaymentBaseEntity)Transfer).Reasons.Line3.IsStringTooLong(35) ||
                // ReSharper disable once PossibleInvalidCastException
                !string.IsNullOrEmpty(((IPaymentBaseEntity)Transfer).Reasons.Line4))
            {
                Transfer.AddWarning("The length of the Reason is too high");
                return false;
            }

            return true;
        }
        #endregion Overrides of FormatValidator
    }
}
