/*
 * Error codes for company suffix checks start at 8; MaxValue = 9 comes one past the last error.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;

namespace Raldevio.Universe.Payment.Services.CommonElements.Validators
{
    public enum CompanySuffixErrors
    {
        SuffixAlreadyExists = 8,
        MaxValue = 9
    }
}
