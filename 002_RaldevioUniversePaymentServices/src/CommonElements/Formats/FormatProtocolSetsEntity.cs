/*
 * Binds FormatProtocolSets values to their stored short numbers and to display texts: the
 * converter takes all its behaviour from EnumNumBaseConverter, and the localization class pairs
 * each listed enum value with an SR resource string.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.ComponentManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.VersionManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Payment.Core.Services.CommonElements;

namespace Raldevio.Universe.Payment.Services.CommonElements.Formats
{
    public class FormatProtocolSetsPropertyConverter : EnumNumBaseConverter<FormatProtocolSets,short>
    {
    }

    public class FormatProtocolSetsLoc : EnumBaseLocalization<FormatProtocolSets ,short>
    {
        /// <summary>
        /// Registers texts for Global and Vcom_ext, keyed by their short value.
        /// </summary>
        protected override void InitLocalizationList()
        {
            Localization.Add((short)FormatProtocolSets.Global  ,SR.Global);
            Localization.Add((short)FormatProtocolSets.Vcom_ext,SR.Vcom_ext);
        }
    }
}
