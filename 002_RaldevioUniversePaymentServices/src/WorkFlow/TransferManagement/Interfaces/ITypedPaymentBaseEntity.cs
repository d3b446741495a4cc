/*
 * Adds the applicant code, issuing branch, confirmation and remittance flags to the base payment.
 */
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface ITypedPaymentBaseEntity :
        IPaymentBaseEntity
    {
        string ApplicantCode { get; set; }
        bool ConfirmFlag { get; set; }
        string IssuingBranch { get; set; }

        bool RemittanceFlag { get; set; }
        
    }
}
