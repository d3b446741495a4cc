/*
 * Error codes for transfer model link checks take 8 and 9, with MaxValue = 10 one past the last.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;

namespace Raldevio.Universe.Payment.Services.CommonElements.Validators
{
    public enum TransferModelLinkErrors
    {
        TransactionTypesSet = 8,
        LinkAlreadyExists = 9,
        MaxValue = 10
    }
}
