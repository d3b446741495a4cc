/*
 * Groups the amount and length limits used by the import specifications. They are internal
 * constants, visible only inside this assembly.
 */
using System;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    internal struct LimitConst
    {
        internal const String AmountCheckCurrencyCode = "BEF";

        internal const decimal MaxAmountForCheckMethodOfPayment				= 100000;
        internal const decimal MaxAmountForPostalAllotmentMethodOfPayment	= 750000;

        internal const decimal MaxAmount			= 9999999999999999999.999M;
        /// <summary>
        /// 1.0E+10M is exponent notation for 10,000,000,000.
        /// </summary>
        internal const decimal MaxAmountAEB34		= 1.0E+10M;

        /// <summary>
        /// 0E+0M is zero and 1.0E+9M is 1,000,000,000.
        /// </summary>
        internal const decimal MinAmountSEPA		= 0E+0M;
        internal const decimal MaxAmountSEPA		= 1.0E+9M;

        internal const short DomReason1LengthAFB160		= 31;
        internal const short DomReason1LengthDTAUS		= 27;
        internal const short DomReason3LengthACH		= 10;
        internal const short DomReason1LengthCLIEOP3	= 32;

        internal const short DomInvoiceLengthSEPA = 27;

    }
}
