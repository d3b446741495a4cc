/*
 * Short-backed codes for the constitution debit type: None = 0, then three choices numbered 1 to
 * 3.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;

namespace Raldevio.Universe.Payment.Services.PaymentElements
{
    public enum ConstitutionDebitType : short
    {
        None = 0,
        UnitFee = 1,
        Global = 2,
        GlobalByCurrency = 3
    }
}
