/*
 * Holds string constants that name the fields of a third-party account record.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public struct THPaccountsFields
    {
        public const string ThpCode = "THP_CODE";
        public const string ThpCurrency = "THP_CURRENCY";
        public const string ThpAccValue = "ELECTRONIC_VALUE";
        public const string Status = "STATUS";
    }
}
