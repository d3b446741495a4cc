/*
 * Declares the filter type for international transfers; it adds nothing to PaymentFilter beyond a
 * constructor that calls the base constructor.
 */
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class InternationalTransferFilter : Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.PaymentFilter
    {
        public InternationalTransferFilter():
            base()
        {
        }
    }
}
