/*
 * Declares the internal payee account for a payment, which can be given as a code, a nullable ID,
 * or a read-only BankAccountEntity.
 */
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IPOInternalBaseEntity : 
        IPaymentBaseEntity
    {
        string CmpPayeeAccount { get; set; }
        BankAccountEntity CmpPayeeAccountEntity { get; }
        int? CmpPayeeAccountID { get; set; }
        string CmpPayeeCode { get; set; }
    }
}
