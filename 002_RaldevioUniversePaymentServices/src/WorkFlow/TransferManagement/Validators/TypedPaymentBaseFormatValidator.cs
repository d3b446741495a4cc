/*
 * Shared format checks for payment transfers. `BasePaymentFormatRules` adds economic-code and
 * country-code rules for any payment entity: the codes are either required or required to be
 * empty, depending on residency flags. `TypedPaymentBaseFormatValidator` holds per-format limits
 * and allowed-value arrays, which derived validators fill in `InitializeFields`. It also offers
 * reusable check methods that those validators register as rules. Each check reads the current
 * `Transfer`, reports a failure as a warning on it (directly or through the required/empty
 * helpers) and returns a bool. Several checks depend on EUR thresholds; one of them converts the
 * threshold into the transfer's currency.
 */
using System;
using System.Linq;
using Raldevio.Universe.Market.Services.CurrencyManagement;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CountryManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    internal class BasePaymentFormatRules<T> : BaseTransferRules<T> where T : class, IPaymentBaseEntity
    {

        public bool EconomicCodeRequiredValidation()
        {
            return StringRequiredValidation(Transfer.EconomicCode, CommonMessages.EconomicCode);
        }
        
        public bool ReferenceRequiredValidation()
        {
            return StringRequiredValidation(Transfer.Reference, CommonMessages.Reference);
        }
        

        public bool CountryCodeEconomicTypeEmptyValidation()
        {
            // The country code is examined only after the economic code passes its emptiness
            // check, so at most one of the two warnings is added.
            if ( EmptyStringRequiredValidation(Transfer.EconomicCode, CommonMessages.EconomicCode))
            {
                return EmptyStringRequiredValidation(Transfer.CountryCode, CommonMessages.CountryCode);
            }
            return false;
        }
        
        public bool RequiredCountryCodeEconomicTypeValidation()
        {
            // The non-short-circuit `&` evaluates both fields, so a transfer missing both codes
            // gets both warnings.
            return StringRequiredValidation(Transfer.EconomicCode, CommonMessages.EconomicCode)
                & StringRequiredValidation(Transfer.CountryCode, CommonMessages.CountryCode);
        }
        public bool CountryCodeEconomicTypeValidation(bool useNonResidentFlags, bool nonResidentFlag)
        {
            // The codes become mandatory only when both flags are true and the payer is not
            // flagged non-resident. For example, with `useNonResidentFlags`=true,
            // `nonResidentFlag`=true and a resident payer, the codes are required. Every other
            // combination requires them to be empty.
            if(useNonResidentFlags)
            {
                if(nonResidentFlag)
                {
                    if (Transfer.PayerIsNonResident != true)
                    { // The PayerIsNonResident flag is used instead of comparing country codes,
                      // since payer country code logic is handled by the application.
                      // If the partner is non resident the fields are mandatory, otherwise they must be empty.
                        return RequiredCountryCodeEconomicTypeValidation();
                    }
                }
            }
            return CountryCodeEconomicTypeEmptyValidation();
        }

        public bool ReminderFlagComboTextValidation(bool flag, ReminderMode mode, string text, IPaymentBaseEntity transaction, string invValueName)
        {
            // The text is required only when the flag is set and the mode is phone. In all other
            // cases the rule passes without inspecting the text.
            return (!flag || mode != ReminderMode.RmdMode_Phone || StringRequiredValidation(text, invValueName));
        }
    }


    internal class TypedPaymentBaseFormatValidator<T> : BaseCustomValidator<T> where T : class, ITypedPaymentBaseEntity
    {
        /// <summary>
        /// This is compared directly with `Transfer.Amount` for EUR transfers, and is converted
        /// from EUR into the transfer currency in `IsCountriesAmmountRuleValid`.
        /// </summary>
        private const Int32 MIN_AMOUNT_FOR_ECONOMIC_TYPE = 50000;

        protected short referenceLength;
        protected decimal maxAmount;
        protected PurposeType[] purposeTypes;

        protected ReminderMode[] reminderModes;
        protected ReminderMode[] bankReminderModes;


        public TypedPaymentBaseFormatValidator(RuleValidator validator) : base(validator)
        {
        }
        
        public TypedPaymentBaseFormatValidator() : base(new RuleValidator())
        {
        }
        protected override void InitializeFields()
        {
            base.InitializeFields();
            referenceLength = 16;
            maxAmount = LimitConst.MaxAmount;

        }

        public Int16 ReferenceLength
        {
            get
            {
                return referenceLength;
            }
        }

        public decimal MaxAmount
        {
            get
            {
                return maxAmount;
            }
        }

        public PurposeType[] PurposeTypes
        {
            get
            {
                return purposeTypes;
            }
        }

        public ReminderMode[] ReminderModes
        {
            get
            {
                return reminderModes;
            }
        }
        public ReminderMode[] BankReminderModes
        {
            get
            {
                return bankReminderModes;
            }
        }


        #region common format rules

        protected bool ReferenceLengthValidation()
        {
            // GUI-only mode skips the length check and reports success.
            if (ForGUIonly)
            {
                return true;
            }
            return TransferService.StringLengthValidation(Transfer.Reference, ReferenceLength, Transfer, CommonMessages.Reference);
        }

        protected bool ApplicantAndPayerInterchangeIssuerFlagValidation()
        {
            // An applicant other than the company must carry the opposite interchange-issuer flag
            // from the payer. Equal flags fail; a blank applicant, or one equal to the company
            // code, passes.
            if (!string.IsNullOrEmpty(Transfer.ApplicantCode)
                && !Transfer.ApplicantCode.IsEqualTo(Transfer.CompanyCode)
                && (Transfer.ApplicantIsInterchangeIssuer == Transfer.PayerIsInterchangeIssuer))
            {
                Transfer.AddWarning(ValidationMessages.ApplicantAndPayerInterchangeIssuerFlag);
                return false;
            }
            return true;
        }

        protected bool ApplicantAndPayerValidation()
        {
            if (!string.IsNullOrEmpty(Transfer.ApplicantCode) && !Transfer.ApplicantCode.IsEqualTo(Transfer.CompanyCode))
            {
                Transfer.AddWarning(ValidationMessages.ApplicantAndPayer);
                return false;
            }
            return true;
        }

        protected bool IssuingBranchValidation()
        {
            if (!Transfer.IssuingBranch.IsEqualTo(Transfer.DebitAccountBranchCode))
            {
                Transfer.AddWarning(ValidationMessages.IssuingBranchAndDebitAccountBranch);
                return false;
            }
            return true;
        }

        protected bool Reason1RequiredValidation()
        {
            return StringRequiredValidation(Transfer.Reasons.Line1, CommonMessages.Reason);
        }


        public bool PurposeForLargAmountValidation(PurposeType purpose)
        {
            // For example, a EUR salary transfer of 15000 fails, while 14999.99 EUR, or 20000 in a
            // non-EUR currency, passes. Purposes other than salary and retirement always pass.
            if (IsIn(purpose, PurposeType.Salary, PurposeType.Retirement) && Transfer.Amount >= 15000 && CurrencyManager.Instance.IsEUR(Transfer.CurrencyCode))
            {
                Transfer.AddWarning(ValidationMessages.PurposeForLargeAmounts);
                return false;
            }
            return true;
        }

        protected bool DebitAccountIDIssuingBranchValidation()
        {
            return TypedPaymentBaseValidator<ITypedPaymentBaseEntity>.DebitAccountIDIssuingBranchValidation(Transfer);
        }

        public bool EconomicMandatoryAEB34_1Validation()
        {
            // For example, 50000 EUR requires an economic code, while 49999 EUR, or any amount in
            // another currency, skips the requirement.
            if ((Transfer.Amount >= MIN_AMOUNT_FOR_ECONOMIC_TYPE) && CurrencyManager.Instance.IsEUR(Transfer.CurrencyCode))
            {
                return StringRequiredValidation(Transfer.EconomicCode, CommonMessages.EconomicCode);
            }
            return true;
        }


        public bool CountryMandatoryAEB34_1Validation()
        {
            if ((Transfer.Amount >= MIN_AMOUNT_FOR_ECONOMIC_TYPE) && CurrencyManager.Instance.IsEUR(Transfer.CurrencyCode))
            {
                return StringRequiredValidation(Transfer.CountryCode, CommonMessages.CountryCode);
            }
            return true;
        }

        protected bool SEPADebitAccountFormatTypeValidation()
        {
            var debitFormatApproved = new BafItemType[] {BafItemType.REGULAR_ACCOUNT, BafItemType.IBAN_BIS};
            // Only regular-account and IBAN_BIS identifiers are accepted for the debit account.
            // Any other type warns and fails.
            var result = Transfer.DebitAccountIDtype.IsIn(debitFormatApproved);
            if (!result)
            {
                Transfer.AddWarning(ValidationMessages.DebitAccountIDtype);
            }
            return result;
        }

        protected bool SEPACreditAccountFormatTypeValidation()
        {
            // Entities that are not internal payments fail without adding a warning.
            var transactionInternal = Transfer as IPaymentInternalBaseEntity;
            if (transactionInternal == null)
            {
                return false;
            }
            // A missing payee account instance is looked up as 0. The `using` disposes whatever
            // the lookup returns. A failed lookup and an unapproved type both end at the same
            // warning.
            var beneficiaryAccountID = AccountIDManagerBank.Instance.GetAccountIDByInstance(transactionInternal.CmpPayeeAccountID ?? 0);
            using (beneficiaryAccountID)
            {
                if (beneficiaryAccountID != null)
                {
                    var creditFormatApproved = new BafItemType[] { BafItemType.REGULAR_ACCOUNT, BafItemType.IBAN_BIS };
                    if (beneficiaryAccountID.SelectedItemType.IsIn(creditFormatApproved))
                    {
                        return true;
                    }
                }
                Transfer.AddWarning(ValidationMessages.CreditAccountIDtype);
            }
            return false;
        }
            public bool DebitAccountBranchCountrySEPAValidation()
            {
                // Unlike the neighbouring checks, this returns its result without adding a
                // warning.
                return CountryManager.Instance.IsSEPACountry(Transfer.PayerAccountBranchCountry);
            }

        public bool CreditAccountBranchCountrySEPAValidation()
        {
            var transactionInternal = Transfer as IPaymentInternalBaseEntity;
            if (transactionInternal == null)
            {
                return false;
            }
            // Fails without a warning when the transfer is not internal or no account is found;
            // the account's country decides otherwise.
            var beneficiaryAccountID = AccountIDManagerBank.Instance.GetAccountIDByInstance(transactionInternal.CmpPayeeAccountID??0);
            using (beneficiaryAccountID)
            {
                if (beneficiaryAccountID != null)
                {
                    return CountryManager.Instance.IsSEPACountry(beneficiaryAccountID.CountryCode);
                }
            }
            return false;
        }

        public bool CurrencyCodeSEPAValidation()
            {
                // If no currency manager instance exists, the check passes. Otherwise any non-EUR
                // currency warns and fails.
                if (CurrencyManager.Instance != null && !CurrencyManager.Instance.IsEUR(Transfer.CurrencyCode))
                {
                    Transfer.AddWarning("Invalid currency");
                    return false;
                }
                return true;
            }

            protected bool EmptyReasonsRequiredValidation()
            {
                // `&&` stops at the first non-empty line, so at most one reason warning is added
                // per run.
                if (EmptyStringRequiredValidation(Transfer.Reasons.Line1, CommonMessages.Reason)
                    && EmptyStringRequiredValidation(Transfer.Reasons.Line2, CommonMessages.Reason)
                    && EmptyStringRequiredValidation(Transfer.Reasons.Line3, CommonMessages.Reason)
                    && EmptyStringRequiredValidation(Transfer.Reasons.Line4, CommonMessages.Reason))
                {
                    return true;
                }
                return false;
            }
        #endregion

            protected bool AmountMaxValueValidation()
            {
            // GUI-only mode skips the maximum-amount check.
            if (ForGUIonly)
            {
                return true;
            }
            return TransferService.AmountMaxValueValidation(Transfer.Amount, MaxAmount, Transfer, CommonMessages.TransactionAmount);
            }


            protected bool IsCountriesAmmountRuleValid(string payeeAccountBranchCountry)
            {
                // A true result means the payment falls under the cross-zone large-amount rule.
                // That requires the payer branch to be in the French additional zone and the payee
                // branch to be neither a SEPA country nor in that zone. Payments outside this
                // pattern return false whatever their amount.
                if (FrenchAdditionalSEPAzone.Countries.Contains(Transfer.PayerAccountBranchCountry)
                    && !CountryManager.Instance.IsSEPACountry(payeeAccountBranchCountry)
                    && !FrenchAdditionalSEPAzone.Countries.Contains(payeeAccountBranchCountry))
                {
                    // A raw amount of at least 50000 qualifies without conversion, in any
                    // currency.
                    if (Transfer.Amount >= MIN_AMOUNT_FOR_ECONOMIC_TYPE)
                    {
                        return true;
                    }
                    double cur = 0;
                    // Smaller amounts are compared with 50000 EUR converted into the transfer
                    // currency at the spot rate for the transaction date. For example, 40000
                    // qualifies if the converted threshold is 38000, but not if it is 45000.
                    var amountConverted = Raldevio.Universe.Market.Services.CurrencyManagement.CurrencyConverter.Instance.GetConvertedAmount(MIN_AMOUNT_FOR_ECONOMIC_TYPE, CurrencyManager.Instance.CodeEuro,
                                       Transfer.CurrencyCode, Transfer.TransactionDate,
                                       CurrExchRateType.PopExchRateType_SpotCurrency,
                                       CurrExchRateDirection.ERD_ToLocalAmount, ref cur);
                    return Transfer.Amount >= amountConverted;


                }

                return false;
            }

            protected bool EconomicTypeValidation(string payeeAccountBranchCountry)
            {
                // Fails only when the economic code is empty and the cross-zone large-amount rule
                // applies; otherwise it passes.
                if (string.IsNullOrEmpty(Transfer.EconomicCode) && IsCountriesAmmountRuleValid(payeeAccountBranchCountry))
                {
                    Transfer.AddWarning(base.ValidationMessages.EconomicTypeMandatory);                  
                    return false;
                }
                return true;
            }

            protected bool CountryCodeValidation(string payeeAccountBranchCountry)
            {
                if (IsCountriesAmmountRuleValid(payeeAccountBranchCountry))
                {
                    if (string.IsNullOrEmpty(Transfer.CountryCode))                        
                    {
                        Transfer.AddWarning(base.ValidationMessages.CountryCodeMandatory);                       
                        return false;
                    }
                    // Under the same rule, the country code must be present and must differ from
                    // the payee branch country, compared ordinally and case-sensitively.
                    if (String.CompareOrdinal(Transfer.CountryCode, payeeAccountBranchCountry) == 0)
                    {
                        Transfer.AddWarning("Invalid country");
                        return false;
                    }
                }
                return true;
            }

            public virtual bool FreeTextValidation()
            {
                // Only the first two free-text lines are checked, each against a length limit of
                // 0. The method is virtual so derived formats can replace the rule.
                if (StringExt.IsStringTooLong(Transfer.FreeText.Line1, 0) || StringExt.IsStringTooLong(Transfer.FreeText.Line2, 0))
                {
                    Transfer.AddWarning(base.ValidationMessages.FreeTextShouldBeEmpty);
                    return false;
                }
                return true;
            }
        }
}
