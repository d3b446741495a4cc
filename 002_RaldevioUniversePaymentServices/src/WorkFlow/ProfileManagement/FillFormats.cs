/*
 * Builds the catalogue of file formats offered for each transaction category and registers it with
 * a TransactionFormats object supplied by the caller. Each internal method creates its own Formats
 * collection, fills it with AddFormat calls, and hands it over in one AddFormats call under a
 * single TransactionCategories value. The methods share no state, so as far as this class shows
 * they can run in any order. The same FormatsEnum value, such as AFB160, appears in several
 * categories with different integers and VB6FormatsEnum values, so an entry is identified by its
 * category as well as its format.
 */
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    /// <summary>
    /// Has no fields, and every method works only on its TransactionFormats argument. The methods
    /// are internal even though the class is public, so they are reachable only from code with
    /// internal access to this assembly.
    /// </summary>
    public static class FillFormats
    {
        /// <summary>
        /// Registers the ClientDrafts formats. Each AddFormat call takes a FormatsEnum value, two
        /// strings, an integer, the category and a VB6FormatsEnum value. In every method of this
        /// class, the category given to each AddFormat matches the one passed to AddFormats at the
        /// end, so a new entry should use the method's own category in both places.
        /// </summary>
        internal static void ClientDrafts(TransactionFormats trnFormats)
        {
            Formats formats;

            // Client drafts
            formats = new Formats();
            // No two entries anywhere in this class share the integer argument. For example, 308
            // is used here and 303 for AEB19 under direct debits, so compare against the other
            // methods before picking a value for a new entry.
            formats.AddFormat(
                FormatsEnum.AEB32, "AEB32", "AEB32", 308, TransactionCategories.ClientDrafts, VB6FormatsEnum.PRE_FMT_EFF_AEB32);
            formats.AddFormat(
                FormatsEnum.AFB160, "AFB160", "AFB160", 700, TransactionCategories.ClientDrafts, VB6FormatsEnum.PRE_FMT_EFF_AFB160);
            formats.AddFormat(
                FormatsEnum.CBI_IB, "CBI_IB", "CBI_IB", 309, TransactionCategories.ClientDrafts, VB6FormatsEnum.PRE_FMT_EFF_CBI_IB);
            formats.AddFormat(
                FormatsEnum.CBI_IR, "CBI_IR", "CBI_IR", 310, TransactionCategories.ClientDrafts, VB6FormatsEnum.PRE_FMT_EFF_CBI_IR);

            // The collection is handed over only after all its AddFormat calls have run, and no
            // other method reuses this Formats instance.
            trnFormats.AddFormats(formats, TransactionCategories.ClientDrafts);
        }

        /// <summary>
        /// Registers three formats under TransactionCategories.Commercial_transfer; the method name
        /// and the category constant are spelled the same.
        /// </summary>
        internal static void Commercial_transfer(TransactionFormats trnFormats)
        {
            Formats formats;

            // Commercial transfers
            formats = new Formats();
            // Here the second and third strings are identical for all three formats. Other methods
            // set them independently, as with AFB160 paired with "AFB 160 dom" under domestic
            // transfers.
            formats.AddFormat(
                FormatsEnum.PAYEXT912, "PAYEXT91.2", "PAYEXT91.2", 20, TransactionCategories.Commercial_transfer, VB6FormatsEnum.PAI_FMT_COM_PAYEXT912);
            formats.AddFormat(
                FormatsEnum.PAYEXT96A, "PAYEXT96.a", "PAYEXT96.a", 19, TransactionCategories.Commercial_transfer, VB6FormatsEnum.PAI_FMT_COM_PAYEXT96A);
            formats.AddFormat(
                FormatsEnum.VIRCOM400, "Vircom400", "Vircom400", 21, TransactionCategories.Commercial_transfer, VB6FormatsEnum.PAI_FMT_COM_VIRCOM400);

            trnFormats.AddFormats(formats, TransactionCategories.Commercial_transfer);
        }

        /// <summary>
        /// AFB160 and CLIEOP3 appear here and again under DomesticTransfer, each with its own
        /// integer (302 against 10, 304 against 12) and its own VB6FormatsEnum value. Editing one
        /// category's entry therefore leaves the other unchanged.
        /// </summary>
        internal static void DomesticDirectDebit(TransactionFormats trnFormats)
        {
            Formats formats;

            // Domestic direct debits payment
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.AEB19, "AEB19", "AEB19", 303, TransactionCategories.DomesticDirectDebit, VB6FormatsEnum.PRE_FMT_DOM_AEB19);
            formats.AddFormat(
                FormatsEnum.AFB160, "AFB160", "AFB 160 dirdeb", 302, TransactionCategories.DomesticDirectDebit, VB6FormatsEnum.PRE_FMT_DOM_AFB160);
            formats.AddFormat(
                FormatsEnum.CLIEOP3, "CLIEOP3", "CLIEOP dirdeb", 304, TransactionCategories.DomesticDirectDebit, VB6FormatsEnum.PRE_FMT_DOM_CLIEOP3);

            trnFormats.AddFormats(formats, TransactionCategories.DomesticDirectDebit);
        }

        /// <summary>
        /// Registers the largest list, nineteen formats, written in alphabetical order of the
        /// FormatsEnum name. For ACH_CCDP the second string is "ACH CCD +" while the third is "ACH
        /// CCDP".
        /// </summary>
        internal static void DomesticTransfer(TransactionFormats trnFormats)
        {
            Formats formats;

            // Domestic transfers
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.ACH_CCD, "ACH CCD", "ACH CCD", 18, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_ACH_CCD);
            formats.AddFormat(
                FormatsEnum.ACH_CCDP, "ACH CCD +", "ACH CCDP", 23, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_ACH_CCDP);
            formats.AddFormat(
                FormatsEnum.ACH_CTX, "ACH CTX", "ACH CTX", 25, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_ACH_CTX);
            formats.AddFormat(
                FormatsEnum.ACH_PPD, "ACH PPD", "ACH PPD", 24, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_ACH_PPD);
            formats.AddFormat(
                FormatsEnum.AEB34, "AEB34", "AEB34", 16, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_AEB34);
            formats.AddFormat(
                FormatsEnum.AFB160, "AFB160", "AFB 160 dom", 10, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_AFB160);
            formats.AddFormat(
                FormatsEnum.AFB320VF, "AFB320VF", "AFB 320 VF", 827, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_AFB320VF);
            formats.AddFormat(
                FormatsEnum.BACS, "BACS", "BACS", 17, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_BACS);
            formats.AddFormat(
                FormatsEnum.BGCS, "BGCS", "BGCS", 13, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_BGCS);
            // The third string need not contain the format name: CBI_PC is paired with "SETIF" and
            // CIRI128 with "LAYOUT 128", in both this method and TreasuryTransfer.
            formats.AddFormat(
                FormatsEnum.CBI_PC, "CBI_PC", "SETIF", 14, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_CBI_PC);
            formats.AddFormat(
                FormatsEnum.CIRI128, "CIRI 128", "LAYOUT 128", 22, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_CIRI128);
            formats.AddFormat(
                FormatsEnum.CLIEOP3, "CLIEOP3", "CLIEOP dom", 12, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_CLIEOP3);
            formats.AddFormat(
                FormatsEnum.DTAUS, "DTAUS", "DTAUS", 11, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_DTAUS);
            formats.AddFormat(
                FormatsEnum.MT100, "MT100", "MT100", 5, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_MT100);
            formats.AddFormat(
                FormatsEnum.MT102, "MT102", "MT102", 6, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_MT102);
            formats.AddFormat(
                FormatsEnum.MT103, "MT103", "MT103", 7, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_MT103);
            formats.AddFormat(
                FormatsEnum.PAYMUL, "PAYMUL", "PAYMUL", 9, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_PAYMUL);
            formats.AddFormat(
                FormatsEnum.PAYORD, "PAYORD", "PAYORD 91.2 dom", 8, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_PAYORD);
            formats.AddFormat(
                FormatsEnum.PS2, "PS2", "PS2", 15, TransactionCategories.DomesticTransfer, VB6FormatsEnum.PAI_FMT_DOM_PS2);

            trnFormats.AddFormats(formats, TransactionCategories.DomesticTransfer);
        }

        /// <summary>
        /// Treasury transfers reuse fifteen of the domestic formats, leaving out BACS, BGCS, MT103
        /// and PAYMUL. Most integers here are the domestic value plus 100; for example, ACH CCD
        /// goes from 18 to 118 and PS2 from 15 to 115.
        /// </summary>
        internal static void TreasuryTransfer(TransactionFormats trnFormats)
        {
            Formats formats;

            // Treasury transfers
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.ACH_CCD, "ACH CCD", "ACH CCD", 118, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_ACH_CCD);
            formats.AddFormat(
                FormatsEnum.ACH_CCDP, "ACH CCD +", "ACH CCDP", 123, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_ACH_CCDP);
            formats.AddFormat(
                FormatsEnum.ACH_CTX, "ACH CTX", "ACH CTX", 125, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_ACH_CTX);
            formats.AddFormat(
                FormatsEnum.ACH_PPD, "ACH PPD", "ACH PPD", 124, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_ACH_PPD);
            formats.AddFormat(
                FormatsEnum.AEB34, "AEB34", "AEB 34", 116, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_AEB34);
            formats.AddFormat(
                FormatsEnum.AFB160, "AFB160", "AFB 160 dom", 110, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_AFB160);
            // AFB320VF breaks that step, with 727 here against 827 under domestic transfers. Its
            // third string also differs ("AFB320 VF" here, "AFB 320 VF" there), and so does
            // AEB34's ("AEB 34" here, "AEB34" there).
            formats.AddFormat(
                FormatsEnum.AFB320VF, "AFB320VF", "AFB320 VF", 727, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_AFB320VF);
            formats.AddFormat(
                FormatsEnum.CBI_PC, "CBI_PC", "SETIF", 114, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_CBI_PC);
            formats.AddFormat(
                FormatsEnum.CIRI128, "CIRI 128", "LAYOUT 128", 122, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_CIRI128);
            formats.AddFormat(
                FormatsEnum.CLIEOP3, "CLIEOP3", "CLIEOP dom", 112, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_CLIEOP3);
            formats.AddFormat(
                FormatsEnum.DTAUS, "DTAUS", "DTAUS", 111, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_DTAUS);
            formats.AddFormat(
                FormatsEnum.MT100, "MT100", "MT100", 105, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_MT100);
            formats.AddFormat(
                FormatsEnum.MT102, "MT102", "MT102", 106, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_MT102);
            formats.AddFormat(
                FormatsEnum.PAYORD, "PAYORD", "PAYORD 91.2 dom", 108, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_PAYORD);
            formats.AddFormat(
                FormatsEnum.PS2, "PS2", "PS2", 115, TransactionCategories.TreasuryTransfer, VB6FormatsEnum.PAI_FMT_TRE_PS2);

            trnFormats.AddFormats(formats, TransactionCategories.TreasuryTransfer);
        }

        /// <summary>
        /// Registers a single format, AEB58, under EarlyCredits; a one-entry Formats goes through
        /// AddFormats the same way as the longer lists.
        /// </summary>
        internal static void EarlyCredits(TransactionFormats trnFormats)
        {
            Formats formats;

            // Early credits
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.AEB58, "AEB58", "AEB 58", 305, TransactionCategories.EarlyCredits, VB6FormatsEnum.PRE_FMT_ANT_AEB58);

            trnFormats.AddFormats(formats, TransactionCategories.EarlyCredits);
        }

        /// <summary>
        /// Files five formats under TransactionCategories.International_transfer, whose spelling
        /// differs from the method name. The category constant, not the method name, decides where
        /// the formats are registered.
        /// </summary>
        internal static void InternationalTransfer(TransactionFormats trnFormats)
        {
            Formats formats;

            // International transfers
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.AFB320, "AFB320", "AFB320", 3, TransactionCategories.International_transfer, VB6FormatsEnum.PAI_FMT_INT_AFB320);
            formats.AddFormat(
                FormatsEnum.DTAZV, "DTAZV", "DTAZV", 4, TransactionCategories.International_transfer, VB6FormatsEnum.PAI_FMT_INT_DTAZV);
            formats.AddFormat(
                FormatsEnum.MT101, "MT101", "MT101", 1, TransactionCategories.International_transfer, VB6FormatsEnum.PAI_FMT_INT_MT101);
            formats.AddFormat(
                FormatsEnum.PAYORD, "PAYORD", "PAYORD 91.2 int", 2, TransactionCategories.International_transfer, VB6FormatsEnum.PAI_FMT_INT_PAYORD);
            // RFT is the only format here with no counterpart in InternationlTreasuryTransfer, and
            // its integer 28 lies outside the 1 to 4 used by the other four entries.
            formats.AddFormat(
                FormatsEnum.RFT, "RFT", "RFT 320", 28, TransactionCategories.International_transfer, VB6FormatsEnum.PAI_FMT_INT_RFT);

            trnFormats.AddFormats(formats, TransactionCategories.International_transfer);
        }

        /// <summary>
        /// Files its entries under TransactionCategories.Group_transfer, not TreasuryTransfer or
        /// International_transfer. It uses the four international formats other than RFT, each with
        /// the international integer plus 100 (MT101 goes from 1 to 101).
        /// </summary>
        internal static void InternationlTreasuryTransfer(TransactionFormats trnFormats)
        {
            Formats formats;

            // Group transfers int
            formats = new Formats();
            formats.AddFormat(
                FormatsEnum.AFB320, "AFB320", "AFB320", 103, TransactionCategories.Group_transfer, VB6FormatsEnum.PAI_FMT_GRP_AFB320);
            formats.AddFormat(
                FormatsEnum.DTAZV, "DTAZV", "DTAZV", 104, TransactionCategories.Group_transfer, VB6FormatsEnum.PAI_FMT_GRP_DTAZV);
            formats.AddFormat(
                FormatsEnum.MT101, "MT101", "MT101", 101, TransactionCategories.Group_transfer, VB6FormatsEnum.PAI_FMT_GRP_MT101);
            formats.AddFormat(
                FormatsEnum.PAYORD, "PAYORD", "PAYORD 91.2 int", 102, TransactionCategories.Group_transfer, VB6FormatsEnum.PAI_FMT_GRP_PAYORD);

            // Lookups for these formats must use the Group_transfer category; renaming this method
            // does not change where they are registered.
            trnFormats.AddFormats(formats, TransactionCategories.Group_transfer);
        }
    }
}
