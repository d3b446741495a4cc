/*
 * Adds the international members to the base payment: correspondent bank codes, currency purchase
 * details, bilateral instructions, netting, RTGS, a disbursement account, and reminder groups for
 * the payee and the payee bank. It is shared by IInternationalTransfer and
 * IInternationalTreasuryTransfer.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IInternationalBaseEntity : 
        IPaymentBaseEntity
    {
        string CmpBeneficiaryCode { get; set; }
        bool AmountInTransactionCurrencyFlag { get; set; }
        bool BeneficiaryIDRequiredFlag { get; set; }
        bool BilateralInstructionFlag { get; set; }
        string BilateralInstructionText { get; set; }
        bool ContractSettlementFlag { get; set; }
        string CorrespondentBICCode { get; set; }
        string CorrespondentBranchCode { get; set; }
        bool CorrespondentOccasionalFlag { get; set; }
        bool CurrencyBuyFlag { get; set; }
        string CurrencyBuyReference { get; set; }
        /// <summary>
        /// CurrencyBuyDate is nullable, unlike the other dates, so it can stay empty when no
        /// currency purchase is recorded.
        /// </summary>
        DateTime? CurrencyBuyDate { get; set; }
        bool ExclusiveSettlementFlag { get; set; }
        bool IntercompanyFlag { get; set; }
        /// <summary>
        /// This property has the same name as the MethodOfPayment in IDomesticBaseEntity but a
        /// different enum type. A type that inherits both interfaces would need an explicit
        /// implementation for one of them.
        /// </summary>
        InternationalMethodOfPayment MethodOfPayment { get; set; }
        bool NettingFlag { get; set; }
        bool PayeeBankReminderFlag { get; set; }
        /// <summary>
        /// The payee bank reminder uses the same flag, mode and number triple as the payee reminder
        /// below.
        /// </summary>
        ReminderMode PayeeBankReminderMode { get; set; }
        string PayeeBankReminderNumber { get; set; }
        bool PayeeReminderFlag { get; set; }
        ReminderMode PayeeReminderMode { get; set; }
        string PayeeReminderNumber { get; set; }

        bool RTGSFlag { get; set; }
        string DisbursementAccount { get; set; }
        /// <summary>
        /// The disbursement account can be given as text or as a nullable ID, the same pattern
        /// DebitAccount and DebitAccountID follow.
        /// </summary>
        int? DisbursementAccountID { get; set; }
        InternationalAllocationOfCharges DisbursementFlag { get; set; }

        PurposeType Purpose { get; set; }
        bool PriorityFlag { get; set; }
        
    }
}
