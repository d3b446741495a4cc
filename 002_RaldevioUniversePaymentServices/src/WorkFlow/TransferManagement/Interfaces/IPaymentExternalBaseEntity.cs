/*
 * Adds what a payment to an outside third party needs: the credit account ID type, the payee code,
 * currency and account, read-only payee address and bank details, and occasional-beneficiary
 * handling.
 */
using Raldevio.Universe.Setup.Services.Parties;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IPaymentExternalBaseEntity :
        IPaymentBaseEntity
    {
        BafItemType CreditAccountIDtype { get; set; }
        bool IsSEPA { get; }
        bool WithTP { get; set; }
        int? THPPayeeAccountID { get; set; }
        string THPPayeeCode { get; set; }
        string THPPayeeCurrencyCode { get; set; }
        /// <summary>
        /// The payee account appears both as a nullable ID and as a settable AccountIDThirdParty
        /// entity.
        /// </summary>
        AccountIDThirdParty THPPayeeAccountEntity { get; set; }
        string PayeeDescription { get; }
        bool PayeeIsNonResident { get; }
        string PayeeBankBICCode { get; }
        string PayeeCountryCode { get; }
        string PayeeAccountBranchCountry { get; }
        string PayeeCityZip { get; }
        string PayeeStreetAddress1 { get; }
        string PayeeAdditionalIdentifier { get; }
        bool BeneficiaryTHPOccasionalFlag { get; set; }
        /// <summary>
        /// The occasional beneficiary ID is nullable and read-only. It goes with
        /// BeneficiaryTHPOccasionalFlag and the delete method below.
        /// </summary>
        int? OccasionalBeneficiaryThpID { get; }
        string BeneficiaryDescription { get; }
        /// <summary>
        /// The payee third party is assigned through this method, while THPPayeeCode sets only the
        /// code string.
        /// </summary>
        void SetTHPPayeeCodeEntity(ThirdParty thpPayeeCodeEntity);
        void DeleteOccasionalBeneficiaryEntity();
    }
}
