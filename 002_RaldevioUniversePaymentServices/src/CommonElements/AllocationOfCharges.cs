using Raldevio.Universe.Core.Technical.EntryPoints.Attributes;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// Aloocation of charges property converter
    /// </summary>
    [ClassHasEntryPoint()]
    public class DomesticAllocationOfChargesPropertyConverter : EnumNumBaseConverter<DomesticAllocationOfCharges, short>
    {
    }

    /// <summary>
    /// Aloocation of charges property converter
    /// </summary>
    [ClassHasEntryPoint()]
    public class InternationalAllocationOfChargesPropertyConverter : EnumNumBaseConverter<InternationalAllocationOfCharges, short>
    {
    }
}
