
/*
 * String constants naming the result fields. Const values are compiled into the code that uses
 * them, so a renamed value needs that code rebuilt.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public struct ImportResultsFields
    {
        public const string Processed = "Processed";
        public const string Imported = "Imported";
        public const string Rejected = "Rejected";
    }
}
