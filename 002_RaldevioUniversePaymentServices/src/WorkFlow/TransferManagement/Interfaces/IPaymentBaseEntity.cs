/*
 * Declares the members every transfer interface here inherits: the debit account, the transaction,
 * value, signing, sending and payment dates, and reason and free-text lines. It also holds ten ZU_
 * strings, ranking fields, and read-only payer, applicant and currency details. The read-only
 * members have only getters, so callers read them and implementations supply their values.
 */
using System;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    /// <summary>
    /// The fully qualified base names come from Core.Services.TransferManagement, and so does
    /// ITransferValidatedEntity, not the IValidatedEntity in this namespace.
    /// </summary>
    public interface IPaymentBaseEntity : Raldevio.Universe.Payment.Core.Services.TransferManagement.IBaseTransferEntity, Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces.ITransferValidatedEntity
    {
        bool THPOccasionalFlag { get; set; }

        string DebitAccount { get; set; }
        int? DebitAccountID { get; set; }
        DateTime TransactionDate { get; set; }
        DateTime ValueDate { get; set; }

        /// <summary>
        /// Reasons and FreeText are get-only line holders of four and two lines. Callers change
        /// their contents rather than assign new holders.
        /// </summary>
        StringLines4 Reasons { get; }
        string BudgetCode { get; set; }
        string CountryCode { get; set; }
        string EconomicCode { get; set; }
        StringLines2 FreeText { get; }
        bool TicketFlag { get; set; }
        DateTime SigningDate { get; set; }
        DateTime SendingDate { get; set; }
        DateTime PaymentDate { get; set; }
        bool CashFlag { get; set; }
        int PaymentID { get; set; }
        PaymentProfileInfo ProfileInfo { get; }
        /// <summary>
        /// Rank and RemittanceSiteNumber are Int16, so they range from -32768 to 32767.
        /// </summary>
        Int16 Rank { get; set; }
        Int16 RemittanceSiteNumber { get; set; }
        bool ExportedFlag { get; set; }

        /// <summary>
        /// These are ten numbered string properties with getters and setters, and they have no
        /// constraints at this level.
        /// </summary>
        String ZU_01 { get; set; }
        String ZU_02 { get; set; }
        String ZU_03 { get; set; }
        String ZU_04 { get; set; }
        String ZU_05 { get; set; }
        String ZU_06 { get; set; }
        String ZU_07 { get; set; }
        String ZU_08 { get; set; }
        String ZU_09 { get; set; }
        String ZU_10 { get; set; }

        /// <summary>
        /// The debit account can also be given as an identifier value plus its BafItemType, besides
        /// DebitAccount and DebitAccountID.
        /// </summary>
        string DebitAccountIDvalue { get; set; }
        BankAccountEntity DebitAccountEntity { get; }
        BafItemType DebitAccountIDtype { get; set; }

        /// <summary>
        /// These debit-account details are get-only, so they cannot be set apart from the account
        /// itself.
        /// </summary>
        string DebitAccountCompanyCode { get; }
        string DebitAccountBranchCode { get; }
        string DebitAccountCurrencyCode { get; }
        string DebitAccountCountryCode { get; }
        string DebitAccountBICCode { get; }

        string PayerDescription { get; }
        bool PayerIsNonResident { get; }
        string PayerBICCode { get; }
        string PayerCountryCode { get; }
        string PayerAccountBranchCountry { get; }
        bool PayerIsInterchangeIssuer { get; }

        string ApplicantDescription { get; }
        bool ApplicantIsInterchangeIssuer { get; }

        bool CmpPayeeIsNonResident { get; }
        string CmpPayeeCountryCode { get; }
        /// <summary>
        /// CurrencyDecimalPlaces is an Int32 that gives the number of decimal places for the
        /// payment currency.
        /// </summary>
        Int32 CurrencyDecimalPlaces { get; }
        string CurrencyCalendarCode { get; }
    }
}
