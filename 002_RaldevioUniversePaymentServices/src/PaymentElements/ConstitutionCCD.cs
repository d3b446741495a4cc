/*
 * Short-backed codes for the CCD constitution setting: None = 0, then two options numbered 1 and
 * 2.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;

namespace Raldevio.Universe.Payment.Services.PaymentElements
{
    public enum ConstitutionCCD : short
    {
        None = 0,
        MaintainMaturityDate = 1,
        MaintainAnticipation = 2
    }
}
