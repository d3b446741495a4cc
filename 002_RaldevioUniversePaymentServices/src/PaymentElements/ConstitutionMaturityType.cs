/*
 * Short-backed codes: None = 0, then M_2 = 1 and M_3 = 2, so the digit in a name is not its
 * number.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;

namespace Raldevio.Universe.Payment.Services.PaymentElements
{
    public enum ConstitutionMaturityType : short
    {
        None = 0,
        M_2 = 1,
        M_3 = 2
    }
}
