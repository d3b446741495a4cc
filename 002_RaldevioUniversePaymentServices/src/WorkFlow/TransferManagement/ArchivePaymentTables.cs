/*
 * Holds a single string constant, PAYMENT_ARCH, under the name
 * ArchivePaymentTables.ArchivePaymentOrder.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class ArchivePaymentTables
    {
        public const string ArchivePaymentOrder = "PAYMENT_ARCH";
    }
}
