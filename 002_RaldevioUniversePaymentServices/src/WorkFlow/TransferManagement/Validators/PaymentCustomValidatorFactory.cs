/*
 * Maps a transaction category, and for format checks an integer format code, to a new validator
 * object that checks transfers of that kind. Callers reach the single shared factory through
 * Instanstance and then call CreateStatusValidator or CreateFormatValidator. CreateFormatValidator
 * hands the format code to a helper for the category, which casts it to that category's format
 * enum and picks a validator class. Any category or format the switches do not list yields null
 * instead of an exception, so callers must check for null. GetPurpose builds a format validator
 * the same way and reads its purpose list.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.CommercialFormatValidators;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalFormatValidators;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.InternationalTreasuryFormatValidators;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    /// <summary>
    /// The factory keeps no fields, so the one shared instance can serve every caller, and each
    /// Create call returns a new validator.
    /// </summary>
    public class PaymentCustomValidatorFactory : IBaseCustomValidatorFactory
    {
        /// <summary>
        /// Holder class for the singleton. The CLR runs its static constructor once, on first
        /// access to Nested, so the instance is created on the first read of Instanstance and not
        /// when the outer class is loaded.
        /// </summary>
        private class Nested
        {
            internal static PaymentCustomValidatorFactory instance;

            static Nested()
            {
                instance = new PaymentCustomValidatorFactory();
            }
        }

        public static PaymentCustomValidatorFactory Instanstance
        {
            get { return Nested.instance; }
        }

        #region IBaseCustomValidatorFactory Members

        /// <summary>
        /// Commercial, International and InternationalTreasury get their own validator classes.
        /// Domestic and DomesticTreasury share the generic TypedPaymentBaseStatusValidator, closed
        /// over their transfer interface. A category missing from the switch falls through to null.
        /// </summary>
        public IBaseCustomValidator CreateStatusValidator(TransactionCategories transactionType)
        {
            switch (transactionType)
            {
                case TransactionCategories.Commercial:
                    return new CommercialStatusValidator();
                case TransactionCategories.Domestic:
                    return new TypedPaymentBaseStatusValidator<IDomesticTransfer>();
                case TransactionCategories.DomesticTreasury:
                    return new TypedPaymentBaseStatusValidator<IDomesticTreasuryTransfer>();
                case TransactionCategories.International:
                    return new InternationalStatusValidator();
                case TransactionCategories.InternationalTreasury:
                    return new InternationalTreasuryStatusValidator();
            }
            return null;
        }

        /// <summary>
        /// The format is an int so that one signature can carry any of the five format enums. Each
        /// helper does its own cast, so the same number can select unrelated formats in different
        /// categories.
        /// </summary>
        public IBaseCustomValidator CreateFormatValidator(TransactionCategories transactionType, int format)
        {
            switch (transactionType)
            {
                case TransactionCategories.Commercial:
                    return CreateCommercialFormatValidator(format);
                case TransactionCategories.Domestic:
                    return CreateDomesticFormatValidator(format);
                case TransactionCategories.DomesticTreasury:
                    return CreateDomesticTreasuryFormatValidator(format);
                case TransactionCategories.International:
                    return CreateInternationalFormatValidator(format);
                case TransactionCategories.InternationalTreasury:
                    return CreateInternationalTreasuryFormatValidator(format);
            }
            return null;
        }

        /// <summary>
        /// Casting an int to an enum does not check that the value is defined. An unknown number
        /// simply matches no case and the method returns null. The same holds for every format
        /// helper below.
        /// </summary>
        private static IBaseCustomValidator CreateCommercialFormatValidator(int format)
        {
            switch ((ComTransFormat)format)
            {
                case ComTransFormat.COMM_PAYEXT96A:
                    return new Commercial_PAYEXT96A_FormatValidator();
                case ComTransFormat.COMM_PAYEXT912:
                    return new Commercial_PAYEXT912_FormatValidator();
                case ComTransFormat.COMM_VIRCOM400:
                    return new Commercial_VIRCOM400_FormatValidator();
            }
            return null;
        }

        /// <summary>
        /// This helper is public, unlike the others, so it can be called directly without going
        /// through CreateFormatValidator.
        /// </summary>
        public static IBaseCustomValidator CreateDomesticFormatValidator(int format)
        {
            switch ((DomTransFormat)format)
            {
                case DomTransFormat.SWIFT_MT100Dom:
                    return new Domestic_MT100_FormatValidator();
                case DomTransFormat.SWIFT_MT102Dom:
                    return new Domestic_MT102_FormatValidator();
                case DomTransFormat.PAYORD:
                    return new Domestic_PAYORD_FormatValidator();
                case DomTransFormat.AFB160:
                    return new Domestic_AFB160_FormatValidator();
                case DomTransFormat.DTAUS:
                    return new Domestic_DTAUS_FormatValidator();
                case DomTransFormat.CLIEOP3:
                    return new Domestic_CLIEOP3_FormatValidator();
                case DomTransFormat.CBI_PC:
                    return new Domestic_CBI_PC_FormatValidator();
                case DomTransFormat.PS2:
                    return new Domestic_PS2_FormatValidator();
                case DomTransFormat.AEB34:
                    return new Domestic_AEB34_FormatValidator();
                case DomTransFormat.CIRI128:
                    return new Domestic_CIRI128_FormatValidator();
                case DomTransFormat.ACH_CCD:
                    return new Domestic_ACH_CCD_FormatValidator();
                case DomTransFormat.ACH_CCDP:
                    return new Domestic_ACH_CCDP_FormatValidator();
                case DomTransFormat.ACH_PPD:
                    return new Domestic_ACH_PPD_FormatValidator();
                case DomTransFormat.ACH_CTX:
                    return new Domestic_ACH_CTX_FormatValidator();
                case DomTransFormat.AEB34_1:
                    return new Domestic_AEB34_1_FormatValidator();
                case DomTransFormat.AEB34_12:
                    return new Domestic_AEB34_12_FormatValidator();
                case DomTransFormat.SCTDOM:
                    return new Domestic_SCTDOM_FormatValidator();
                case DomTransFormat.AFB320VF:
                    return new Domestic_AFB320VF_FormatValidator();
                // SWIFT_MT101 and SWIFT_MT101_Dom are two enum values for one format and share one
                // validator class.
                case DomTransFormat.SWIFT_MT101:
                case DomTransFormat.SWIFT_MT101_Dom:
                    return new Domestic_MT101_FormatValidator();
                case DomTransFormat.XML_VDOM:
                    return new Domestic_XML_VDOM_FormatValidator();
            }
            return null;
        }

        /// <summary>
        /// Treasury formats use their own enum, TresTransFormat, so these cases are separate from
        /// the domestic cases above even where the names match, such as PAYORD or AEB34.
        /// </summary>
        private static IBaseCustomValidator CreateDomesticTreasuryFormatValidator(int format)
        {
            switch ((TresTransFormat)format)
            {
                case TresTransFormat.SWIFT_MT101:
                    return new Treasury_MT101_FormatValidator();
                case TresTransFormat.PAYORD:
                    return new Treasury_PAYORD_FormatValidator();
                case TresTransFormat.AFB160:
                    return new Treasury_AFB160_FormatValidator();
                case TresTransFormat.DTAUS:
                    return new Treasury_DTAUS_FormatValidator();
                case TresTransFormat.AEB34:
                    return new Treasury_AEB34_FormatValidator();
                case TresTransFormat.ACH_CCD:
                    return new Treasury_ACH_CCD_FormatValidator();
                case TresTransFormat.AFB320VF:
                    return new Treasury_AFB320VF_FormatValidator();
                case TresTransFormat.ISO_XML_VTS:
                    return new Treasury_ISO_XML_VTS_FormatValidator();
                case TresTransFormat.SCTDOM:
                    return new Treasury_SCTDOM_FormatValidator();
            }
            return null;
        }

        private static IBaseCustomValidator CreateInternationalFormatValidator(int format)
        {
            switch ((IntTransFormat)format)
            {
                case IntTransFormat.SWIFT_MT101:
                    return new International_MT101_FormatValidator();
                case IntTransFormat.PAYORD:
                    return new International_PAYORD_FormatValidator();
                case IntTransFormat.AFB320:
                    return new International_AFB320_FormatValidator();
                case IntTransFormat.DTAZV:
                    return new International_DTAZV_FormatValidator();
                case IntTransFormat.RFT:
                    return new International_RFT_FormatValidator();
                case IntTransFormat.AEB34_1:
                    return new International_AEB34_1_FormatValidator();
                case IntTransFormat.AEB34_12:
                    return new International_AEB34_12_FormatValidator();
                case IntTransFormat.SCTINT:
                    return new International_SCTINT_FormatValidator();
                case IntTransFormat.XML:
                    return new International_XML_FormatValidator();
            }
            return null;
        }

        /// <summary>
        /// Covers fewer formats than the plain international helper. For example, RFT and XML have
        /// cases there but none here, so they return null.
        /// </summary>
        private static IBaseCustomValidator CreateInternationalTreasuryFormatValidator(int format)
        {
            switch ((IntTresTransFormat)format)
            {
                case IntTresTransFormat.SWIFT_MT101:
                    return new InternationalTreasury_MT101_FormatValidator();
                case IntTresTransFormat.PAYORD:
                    return new InternationalTreasury_PAYORD_FormatValidator();
                case IntTresTransFormat.AFB320:
                    return new InternationalTreasury_AFB320_FormatValidator();
                case IntTresTransFormat.DTAZV:
                    return new InternationalTreasury_DTAZV_FormatValidator();
                case IntTresTransFormat.ISO_XML_VTSI:
                    return new InternationalTreasury_ISO_XML_VTSI_FormatValidator();
                case IntTresTransFormat.SCTINT:
                    return new InternationalTreasury_SCTINT_FormatValidator();
            }
            return null;
        }

        /// <summary>
        /// Returns the purpose types that the chosen format validator exposes. A null transfer, an
        /// unknown category or format, or a validator that is not of the expected base type each
        /// gives null. Only the category and format decide which validator is built.
        /// </summary>
        public PurposeType[] GetPurpose(TransactionCategories category, int formatType, IBaseBaseEntity transfer)
        {
            if (transfer == null)
            {
                return null;
            }
            // Builds a new format validator just to read its purpose list. The object is not
            // validated or kept.
            IBaseCustomValidator creator = CreateFormatValidator(category, formatType);
            if (creator == null)
            {
                return null;
            }

            // Only Domestic, International and DomesticTreasury validators are asked for purpose
            // types. For Commercial or InternationalTreasury the switch has no case, so the method
            // returns null even when a validator exists.
            switch (category)
            {
                case TransactionCategories.Domestic:
                    // The as cast yields null when the created validator does not derive from
                    // DomesticFormatValidator. The code then breaks out of the switch and returns
                    // null rather than throwing.
                    DomesticFormatValidator dom = creator as DomesticFormatValidator;
                    if (dom != null)
                    {
                        return dom.PurposeTypes;
                    }
                    break;
                case TransactionCategories.International:
                    InternationalFormatValidator inter = creator as InternationalFormatValidator;
                    if (inter != null)
                    {
                        return inter.PurposeTypes;
                    }
                    break;
                case TransactionCategories.DomesticTreasury:
                    DomesticTreasuryFormatValidator dtreas = creator as DomesticTreasuryFormatValidator;
                    if (dtreas != null)
                    {
                        return dtreas.PurposeTypes;
                    }
                    break;
            }
            return null;
        }
        #endregion
    }
}
