
/*
 * String constants naming the import report tables, read through the type name without an
 * instance.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public struct ImportReportTables
    {
        public const string ImportResults = "IMPORT";
        public const string THPaccounts = "THP_ACCOUNTS";
    }
}
