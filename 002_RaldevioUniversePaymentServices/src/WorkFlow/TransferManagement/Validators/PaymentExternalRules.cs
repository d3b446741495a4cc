/*
 * Holds rules for payments going to external parties, meant for format validators whose transfer
 * type implements IPaymentExternalBaseEntity. Each public method checks one condition on Transfer
 * and returns a bool. Most of them add a warning to the transfer or call the base
 * StringRequiredValidation when the check fails. Country and currency lookups go through manager
 * properties that use injected instances if set and the shared instances otherwise. Whether BIC
 * fields are required depends on the transfer's regime type, which is read once and cached.
 */
using System.Linq;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CountryManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    internal class PaymentExternalRules<T> : BasePaymentFormatRules<T>
        where T : class, IPaymentExternalBaseEntity
    {
        private ICountryManager countryManager;
        private ICurrencyManager currencyManager;
        private int[] woBicControlFormatInts;
        /// <summary>
        /// Cache for IsToExcludeBicControl. It stays null until the first BIC check reads it.
        /// </summary>
        private bool? isToExcludeBicControl;

        /// <summary>
        /// Clearing the injected managers does not leave the properties empty. Later reads fall
        /// back to the shared CountryManager and CurrencyManager instances.
        /// </summary>
        public override void Dispose()
        {
            countryManager = null;
            currencyManager = null;

            base.Dispose();
        }

        /// <summary>
        /// Setting this property lets callers supply another country manager. Setting it to null
        /// restores the shared instance.
        /// </summary>
        public ICountryManager CountryManager
        {
            get { return countryManager ?? global::Raldevio.Universe.Setup.Services.CountryManagement.CountryManager.Instance; }
            set { countryManager = value; }
        }

        public ICurrencyManager CurrencyManager
        {
            get { return currencyManager ?? global::Raldevio.Universe.Setup.Services.CurrencyManagement.CurrencyManager.Instance; }
            set { currencyManager = value; }
        }

        public bool RequiredBeneficiaryValidation()
        {
            if (!StringRequiredValidation(Transfer.BeneficiaryDescription, "Beneficiary"))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Checks all six invoice lines with IsStringTooLong. If any line fails, one warning is
        /// added and the method returns false, so the caller cannot tell which line failed.
        /// </summary>
        public bool InvoicesValidation(Core.Services.CommonElements.StringLines6 invoices)
        {
            if (invoices.Line1.IsStringTooLong() || invoices.Line2.IsStringTooLong() || invoices.Line3.IsStringTooLong() ||
                invoices.Line4.IsStringTooLong() || invoices.Line5.IsStringTooLong() || invoices.Line6.IsStringTooLong())
            {
                Transfer.AddWarning("The Invoice should be empty");
                return false;
            }
            return true;
        }

        /// <summary>
        /// A resident party never makes this true. For example, a non-resident payee with
        /// CountryCode FR and PayeeCountryCode DE returns true. If both parties are residents the
        /// result is false, whatever their country codes.
        /// </summary>
        public bool AreInternationalCountryCodesDifferent()
        {
            var countryCode = Transfer.CountryCode;
            if ((Transfer.PayeeIsNonResident && !countryCode.IsEqualTo(Transfer.PayeeCountryCode)) ||
                (Transfer.PayerIsNonResident && !countryCode.IsEqualTo(Transfer.PayerCountryCode)))
            {
                return true;
            }
            return false;
        }

        public bool CreditAccountBranchCountriesAreDifferent()
        {
            // Returns true when the payee and payer account branch countries differ according to
            // IsEqualTo.
            return !Transfer.PayeeAccountBranchCountry.IsEqualTo(Transfer.PayerAccountBranchCountry);
        }

        public bool CreditAccountFormatTypeSEPAValidation()
        {
            if (Transfer.CreditAccountIDtype != BafItemType.IBAN)
            {
                Transfer.AddWarning("Invalid Format type of Credit Account Id");
                return false;
            }
            return true;
        }

        public bool DebitAccountBranchCountrySEPAValidation()
        {
            return CountryManager.IsSEPACountry(Transfer.PayerAccountBranchCountry);
        }

        public bool CreditAccountBranchCountrySEPAValidation()
        {
            return CountryManager.IsSEPACountry(Transfer.PayeeAccountBranchCountry);
        }

        /// <summary>
        /// When direct is true, no address is required. Otherwise the zip/city field is checked
        /// first and the street only after it passes, so a transfer missing both fails on the
        /// zip/city check alone.
        /// </summary>
        public bool DirectValidation(bool direct)
        {
            if (direct)
            {
                return true;
            }

            if (!StringRequiredValidation(Transfer.PayeeCityZip, "Zip code and city of third party (transfer payee)"))
            {
                return false;
            }

            if (!StringRequiredValidation(Transfer.PayeeStreetAddress1, "Street of third party (transfer payee)"))
            {
                return false;
            }
            return true;
        }

        public bool DebitAccountFormatTypeSEPAValidation()
        {
            if (Transfer.DebitAccountIDtype != BafItemType.IBAN)
            {
                Transfer.AddWarning("Invalid Format type of Debit Account Id");
                return false;
            }
            return true;
        }

        /// <summary>
        /// When the regime type is on the exclusion list, this passes without looking at
        /// PayerBICCode. The issuing-branch and credit-account BIC checks below follow the same
        /// rule.
        /// </summary>
        public bool DebitAccountBICcodeSEPAValidation()
        {
            if (!IsToExcludeBicControl && !StringRequiredValidation(Transfer.PayerBICCode, "BIC of Debit Account Branch"))
            {
                return false;
            }
            return true;
        }

        public bool IssuingBranchBICcodeSEPAValidation()
        {
            if (!IsToExcludeBicControl && !StringRequiredValidation(Transfer.BranchBicCode, "BIC of Issuing Branch"))
            {
                return false;
            }
            return true;
        }

        public bool PayerDescriptionSEPAValidation()
        {
            if (!StringRequiredValidation(Transfer.PayerDescription, "Payor description"))
            {
                return false;
            }
            return true;
        }

        public bool PayeeDescriptionSEPAValidation()
        {
            if (!StringRequiredValidation(Transfer.PayeeDescription, "Payee description"))
            {
                return false;
            }
            return true;
        }

        public bool CreditAccountBICcodeSEPAValidation()
        {
            if (!IsToExcludeBicControl && !StringRequiredValidation(Transfer.PayeeBankBICCode, "BIC of Credit Account Branch"))
            {
                return false;
            }
            return true;
        }

        public bool ApplicantDescriptionSEPAValidation()
        {
            if (!StringRequiredValidation(Transfer.ApplicantDescription, "Applicant description"))
            {
                return false;
            }
            return true;
        }

        public bool CurrencyCodeSEPAValidation()
        {
            // This reads the CurrencyManager property, so when no manager has been injected the
            // shared instance is used.
            if (CurrencyManager != null)
            {
                if (!CurrencyManager.IsEUR(Transfer.CurrencyCode))
                {
                    Transfer.AddWarning("Invalid currency");
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Regime types for which BIC fields are not required. The array is built on first use and
        /// kept in woBicControlFormatInts for the life of this rules object.
        /// </summary>
        private System.Collections.Generic.IEnumerable<int> WoBicControlFormatInts
        {
            get
            {
                return woBicControlFormatInts ?? (woBicControlFormatInts = new[]
                    {
                        (int) DomTransFormat.TT,
                        (int) DomTransFormat.AEB34_REJECTED_FILE,
                        (int) DomTransFormat.AEB34_REJECTED_REP_FILE,
                        (int) DomTransFormat.AEB34_1_REJECTED_FILE,
                        (int) DomTransFormat.AEB34_1_REJECTED_REP_FILE,
                        (int) DomTransFormat.TransferOrderTT,
                        (int) DomTransFormat.Payorder_REJECTED_FILE,
                        (int) DomTransFormat.Payorder_REJECTED_REP_FILE,
                        (int) DomTransFormat.AEB34_12_REJECTED_FILE,
                        (int) DomTransFormat.AEB34_12_REJECTED_REP_FILE,
                        (int) DomTransFormat.TO_T
                    });
            }
        }

        /// <summary>
        /// The result is computed from Transfer.SetupProfileInfo.RegimeType on the first BIC check
        /// and then cached. If Transfer or its regime type changes later, the cached value is still
        /// used. The assignment inside ?? always stores a non-null bool, so GetValueOrDefault never
        /// has to fall back to false.
        /// </summary>
        private bool IsToExcludeBicControl
        {
            get
            {
                return
                    (isToExcludeBicControl ??
                     (isToExcludeBicControl = WoBicControlFormatInts.Contains(Transfer.SetupProfileInfo.RegimeType))).
                        GetValueOrDefault();
            }
        }
    }
}
