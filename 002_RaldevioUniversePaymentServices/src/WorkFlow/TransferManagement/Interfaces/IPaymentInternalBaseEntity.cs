/*
 * Adds an applicant code and a read-only payee branch country to internal payments. ApplicantCode
 * is also declared in ITypedPaymentBaseEntity.
 */
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IPaymentInternalBaseEntity :
        IPOInternalBaseEntity, IPaymentBaseEntity
    {
        string ApplicantCode { get; set; }
        string PayeeAccountBranchCountry { get; }
    }
}
