/*
 * Extends BaseRemittanceAttributes with five remittance keys. Each has a same-named member in
 * PaymentRemittanceFields that maps it to a column string.
 */
using Raldevio.Universe.Payment.Core.Services.RemittanceManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class PaymentRemittanceAttributes : BaseRemittanceAttributes
    {

        public const string DebitType = "DebitType";
        public const string Mobilisation = "Mobilisation";
        public const string ExpireType = "ExpireType";
        public const string ExpireValue = "ExpireValue";
        public const string ExpireAction = "ExpireAction";
    }
}
