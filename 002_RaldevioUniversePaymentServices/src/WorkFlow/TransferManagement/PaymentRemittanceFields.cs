/*
 * Extends BaseRemittanceDBFields with six column strings. DEPOSIT_ID is the value for
 * RemittanceID. The other five line up by member name with PaymentRemittanceAttributes, for
 * example ExpireType maps to EXP_TRANSF_TYPE.
 */
using Raldevio.Universe.Payment.Core.Services.RemittanceManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class PaymentRemittanceFields : BaseRemittanceDBFields
    {
        public const string RemittanceID = "DEPOSIT_ID";

        public const string DebitType = "CADRE_DEBIT";
        public const string Mobilisation = "MOBILISATION";
        public const string ExpireType = "EXP_TRANSF_TYPE";
        public const string ExpireValue = "EXP_TRANSF_VALUE";
        public const string ExpireAction = "EXP_TRANSF_ACTION";
    }
}
