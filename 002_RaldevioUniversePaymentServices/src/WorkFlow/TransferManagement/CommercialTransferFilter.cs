/*
 * A commercial transfer filter that inherits every PAYMENT-table expression from PaymentFilter
 * unchanged.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class CommercialTransferFilter : PaymentFilter
    {
        #region .Ctor
        public CommercialTransferFilter()
            : base()
        {
        }
        #endregion
    }
}
