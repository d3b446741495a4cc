/*
 * Holds the property names of an archived occasional third party as string constants, each equal
 * to its own identifier, for code that addresses fields by name.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// The constants fall into four groups: the beneficiary's own fields, its address, its bank
    /// with the bank's address, and the values tying a record to a transaction.
    /// </summary>
    public class OccasionalThirdPartyArchAttributes
    {
        /// <summary>
        /// These names and the address names except AddressCountryDescription are the same strings
        /// OccasionalBeneficiaryProcessor uses as field-map keys. That class writes them as
        /// literals, so a change here does not reach it.
        /// </summary>
        public const string Description = "Description";
        public const string CorpIDCode = "CorpIDCode";
        public const string AdditionalIdentifierType = "AdditionalIdentifierType";
        public const string AdditionalIdentifier = "AdditionalIdentifier";
        public const string ResidentFlag = "ResidentFlag";

        public const string AddressStreet1 = "AddressStreet1";
        public const string AddressStreet2 = "AddressStreet2";
        public const string AddressCityZip = "AddressCityZip";
        public const string AddressCountryCode = "AddressCountryCode";
        public const string AddressCountryDescription = "AddressCountryDescription";
        public const string AddressProvince = "AddressProvince";

        /// <summary>
        /// The bank group repeats the beneficiary and address names with a Bank prefix.
        /// </summary>
        public const string BankDescription = "BankDescription";
        public const string BankBICCode = "BankBICCode";
        public const string BankAdditionalIdentifierType = "BankAdditionalIdentifierType";
        public const string BankAdditionalIdentifier = "BankAdditionalIdentifier";
        public const string BankCurrencyCode = "BankCurrencyCode";
        public const string BankDomiciliation = "BankDomiciliation";

        public const string BankAddressStreet1 = "BankAddressStreet1";
        public const string BankAddressStreet2 = "BankAddressStreet2";
        public const string BankAddressCityZip = "BankAddressCityZip";
        public const string BankAddressCountryCode = "BankAddressCountryCode";
        public const string BankAddressCountryDescription = "BankAddressCountryDescription";
        public const string BankAddressProvince = "BankAddressProvince";

        /// <summary>
        /// These identify the record: archive ID, site, transaction number and type, and amendment
        /// number.
        /// </summary>
        public const string OccasionalThirdPartyArchID = "OccasionalThirdPartyArchID";
        public const string SiteNumber = "SiteNumber";
        public const string TransactionNumber = "TransactionNumber";
        public const string TransactionType = "TransactionType";
        public const string AmendmentNumber = "AmendmentNumber";
    }
}
