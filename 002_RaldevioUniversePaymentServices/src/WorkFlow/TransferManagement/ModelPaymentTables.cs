/*
 * Holds PAYMENT_MODEL under the member name ArchivePaymentOrder, the same member name
 * ArchivePaymentTables uses for PAYMENT_ARCH.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class ModelPaymentTables
    {
        public const string ArchivePaymentOrder = "PAYMENT_MODEL";
    }
}
