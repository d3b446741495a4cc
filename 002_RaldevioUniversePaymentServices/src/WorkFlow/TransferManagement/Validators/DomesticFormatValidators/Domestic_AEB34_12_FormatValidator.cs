/*
 * Configures validation of domestic transfers in the AEB34_12 format on top of
 * DomesticFormatValidator. InitializeFields sets a 16-character reference length and
 * format-specific lists of payment methods, charge allocations and purposes. InitializeRules adds
 * SEPA-oriented checks after the base ones. AccountFormatTypeValidation is the one check written
 * here. It reads the transfer held by the base class, adds a warning for each problem it finds and
 * returns false if it found any.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements;
    using Raldevio.Universe.Payment.Services.CommonElements.Formats;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
    using Raldevio.Universe.Setup.Services.AccountsID;
    using Raldevio.Universe.Setup.Services.CountryManagement;

    internal class Domestic_AEB34_12_FormatValidator : DomesticFormatValidator
    {
        #region Methods

        protected override void InitializeFields()
        {
            // The base runs first so the values assigned below replace any it set. maxAmount and
            // reminderModes are not assigned here and keep the base values.
            base.InitializeFields();
            this.referenceLength = 16;
            this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Dom_AEB34_12, DomesticMethodOfPayment>(typeof(MethodOfPayment_Dom_AEB34_12));
            this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Dom_AEB34_12, DomesticAllocationOfCharges>(typeof(AllocationOfCharges_Dom_AEB34_12));
            this.purposeTypes = this.ruleValidator.ConvertArray<Purpose_Dom_AEB34_12, PurposeType>(typeof(Purpose_Dom_AEB34_12));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            this.AddCheckRule(10, AccountFormatTypeValidation);
            this.AddCheckRule(10, () => ExternalRules.IssuingBranchBICcodeSEPAValidation());
            this.AddCheckRule(10, () => ExternalRules.CreditAccountBICcodeSEPAValidation());
            this.AddCheckRule(20, () => ExternalRules.CurrencyCodeSEPAValidation());
            this.AddCheckRule(40, () => DomesticRules.ReminderFlagValidation());
            this.AddCheckRule(40, () => DomesticRules.BankReminderFlagComboTextValidation());
        }

        public bool AccountFormatTypeValidation()
        {
            string debitCountryCode = this.Transfer.PayerCountryCode;
            string creditCountryCode = this.Transfer.PayeeCountryCode;
            bool isValid = true;

            // An occasional payee carries its BIC on OccasionalEntity, reached by casting Transfer
            // to DomesticTransfer, so the transfer must be of that type when the flag is set or
            // the cast throws.
            if (this.Transfer.THPOccasionalFlag)
            {
                if (string.IsNullOrEmpty(((DomesticTransfer)this.Transfer).OccasionalEntity.BankBICCode))
                {
                    this.Transfer.AddWarning("Payee BIC code is mandatory");
                    isValid = false;
                }
            }
            else if (string.IsNullOrEmpty(this.Transfer.PayeeBankBICCode))
            {
                this.Transfer.AddWarning("Payee BIC code is mandatory");
                isValid = false;
            }
            // The checks never return early, so one call can add several warnings. A missing BIC
            // and a non-SEPA payee country give two warnings and false.
            if (!CountryManager.Instance.IsSEPACountry(creditCountryCode))
            {
                this.Transfer.AddWarning("Payee country must be included in SEPA Zone");
                isValid = false;
            }
            // IBAN is required only when payer and payee country codes differ. With payer ES and
            // payee FR, a debit IBAN and a credit account of another type add one warning for the
            // credit account and return false. ES to ES skips both checks.
            if (debitCountryCode != creditCountryCode)
            {
                if (this.Transfer.DebitAccountIDtype != BafItemType.IBAN)
                {
                    this.Transfer.AddWarning("Invalid Format type of Debit Account Id");
                    isValid = false;
                }
                if (this.Transfer.CreditAccountIDtype != BafItemType.IBAN)
                {
                    this.Transfer.AddWarning("Invalid Format type of Credit Account Id");
                    isValid = false;
                }
            }

            return isValid;
        }

        #endregion
    }
}
