/*
 * Adds no members; all filtering behaviour comes from PaymentFilter.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class DomesticTransferFilter : PaymentFilter
    {
    }
}
