/*
 * Declares a public class with no fields, constants or methods.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class ModelPaymentOrderFields
    {
    }
}
