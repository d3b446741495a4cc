/*
 * Names the archive table THP_EXTRAS_ARCH and its columns as internal constants, so only code in
 * the same assembly can use them.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// Many constants echo a name in OccasionalThirdPartyArchAttributes, but not all match exactly.
    /// Examples are Address_ZipCodeAndCity against AddressCityZip, Province against
    /// AddressProvince, and CountryCode against AddressCountryCode.
    /// </summary>
    internal class OccasionalThirdPartyArchDBFields
    {
        internal const string TableName = "THP_EXTRAS_ARCH";
        internal const string Description = "DESCRIPTION";
        internal const string CorpIDCode = "THP_LEGAL_CODE";
        internal const string AdditionalIdentifierType = "THP_ID_TYPE";
        internal const string AdditionalIdentifier = "THP_ID";
        internal const string ResidentFlag = "THP_RESID_FLAG";
        /// <summary>
        /// The address spans four numbered columns. ADDRESS_3 holds zip and city, the same number
        /// that OccasionalBeneficiaryProcessor's import key ImpExp_OccasionalBeneficiaryAddress3
        /// carries for AddressCityZip.
        /// </summary>
        internal const string Address_Street1 = "ADDRESS_1";
        internal const string Address_Street2 = "ADDRESS_2";
        internal const string Address_ZipCodeAndCity = "ADDRESS_3";
        internal const string Address_CountryName = "ADDRESS_4";
        internal const string Province = "AREA";
        internal const string CountryCode = "COUNTRY_CODE";
        /// <summary>
        /// The bank columns repeat the beneficiary layout with a BANK_ prefix, including four
        /// numbered address columns and their own area and country code.
        /// </summary>
        internal const string BankBICCode = "BANK_BIC_CODE";
        internal const string BankAdditionalIdentifierType = "BANK_ID_TYPE";
        internal const string BankAdditionalIdentifier = "BANK_ID";
        internal const string BankDomiciliation = "BANK_DOMICILIATION";
        internal const string BankDescription = "BANK_DESCRIPTION";
        internal const string BankCurrencyCode = "BANK_CUR_CODE";
        internal const string BankAddress_Street1 = "BANK_ADDRESS_1";
        internal const string BankAddress_Street2 = "BANK_ADDRESS_2";
        internal const string BankAddress_ZipCodeAndCity = "BANK_ADDRESS_3";
        internal const string BankAddress_CountryName = "BANK_ADDRESS_4";
        internal const string BankProvince = "BANK_AREA";
        internal const string BankCountryCode = "BANK_COUNTRY_CODE";

        internal const string OccasionalThirdPartyArchID = "THP_EXTRAS_ARCH_ID";
        internal const string SiteNumber = "SITE_NUMBER";
        /// <summary>
        /// The transaction number and type are stored in columns named PAYMENT_CODE and
        /// PAYMENT_TYPE.
        /// </summary>
        internal const string TransactionNumber = "PAYMENT_CODE";
        internal const string TransactionType = "PAYMENT_TYPE";
        internal const string AmendmentNumber = "AM_NUMBER";
    }
}
