/*
 * Adds the domestic members to the base payment: charge allocation, settlement and intercompany
 * flags, a domestic method of payment, purpose, priority and free text. It also holds two reminder
 * groups, one for the payee and one for the payee bank. Invoices has only a getter, so its
 * StringLines7 holder cannot be replaced through this interface.
 */
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IDomesticBaseEntity : 
        IPaymentBaseEntity
    {

        bool BeneficiaryIDRequiredFlag { get; set; }
        bool ContractSettlementFlag { get; set; }
        /// <summary>
        /// The type is DomesticAllocationOfCharges, while IInternationalBaseEntity declares a
        /// DisbursementFlag of a different type. A class that implements both must implement at
        /// least one of them explicitly.
        /// </summary>
        DomesticAllocationOfCharges DisbursementFlag { get; set; }
        bool ExclusiveSettlementFlag { get; set; }
        StringLines7 Invoices { get; }
        DomesticMethodOfPayment MethodOfPayment { get; set; }
        bool PayeeBankReminderFlag { get; set; }
        string FreeText3 { get; set; }

        bool IntercompanyFlag { get; set; }
        /// <summary>
        /// Each reminder is a triple of flag, mode and number, and the payee bank has a matching
        /// triple below.
        /// </summary>
        bool PayeeReminderFlag { get; set; }
        ReminderMode PayeeReminderMode { get; set; }
        string PayeeReminderNumber { get; set; }
        bool PriorityFlag { get; set; }
        PurposeType Purpose { get; set; }
        ReminderMode PayeeBankReminderMode { get; set; }
        string PayeeBankReminderNumber { get; set; }
        
    }
}
