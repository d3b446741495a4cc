/*
 * Builds format and regime catalogues in memory, without a database. FillFormats adds the formats
 * of one transaction category to a TransactionFormats; GetFormats and GetFormat read them back by
 * category, type and code; FillRegims adds the regimes of a single Format to its Regims list. The
 * tests check which codes a category gets, that categories stay apart, and that codes are unique
 * within a category and within a format's regimes.
 */
using System.Linq;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Xunit;

namespace Universe.Tests
{
    public class FormatCatalogTests
    {
        [Fact]
        public void FillFormatsAndRegimsGiveBackWhatIsRegisteredForACategory()
        {
            var catalog = new TransactionFormats();
            FillFormats.ClientDrafts(catalog);
            FillFormats.Commercial_transfer(catalog);

            Formats drafts = catalog.GetFormats(TransactionCategories.ClientDrafts);
            // ClientDrafts gives four formats with these codes in this order, each tagged with its
            // category. Code 700 is an AFB160 format.
            Assert.Equal(new[] { 308, 700, 309, 310 }, drafts.Select(f => f.Code).ToArray());
            Assert.All(drafts, f => Assert.Equal(TransactionCategories.ClientDrafts, f.Category));
            Assert.Equal(FormatsEnum.AFB160, drafts.GetFormat(700).FormatType);
            // A category that nothing was filled for returns an empty list rather than failing.
            Assert.Empty(catalog.GetFormats(TransactionCategories.EarlyCredits));
            Assert.DoesNotContain(catalog.GetFormats(TransactionCategories.Commercial_transfer), f => f.Category == TransactionCategories.ClientDrafts);

            Format cbiIr = catalog.GetFormat(TransactionCategories.ClientDrafts, FormatsEnum.CBI_IR, 310);
            // Regimes are filled one format at a time: 310 (CBI_IR) gets 441, 442, 443 and 440,
            // with 440 the standard one.
            FillRegims.FillRegimsForFormatCode310(cbiIr);
            Assert.Equal(new[] { 441, 442, 443, 440 }, cbiIr.Regims.Select(r => r.Code).ToArray());
            Assert.Equal(RegimsEnum.Standard, cbiIr.Regims.Single(r => r.Code == 440).RegimType);
        }

        [Fact]
        public void EachTransferFormatAndRegimHasItsOwnCodeAndType()
        {
            var catalog = new TransactionFormats();
            FillFormats.DomesticTransfer(catalog);
            FillFormats.TreasuryTransfer(catalog);
            Formats domestic = catalog.GetFormats(TransactionCategories.DomesticTransfer), treasury = catalog.GetFormats(TransactionCategories.TreasuryTransfer);
            Assert.Equal(new[] { FormatsEnum.BGCS, FormatsEnum.CBI_PC, FormatsEnum.PAYMUL }, new[] { 13, 14, 9 }.Select(c => domestic.GetFormat(c).FormatType).ToArray());
            Assert.Equal(new[] { FormatsEnum.AEB34, FormatsEnum.CBI_PC }, new[] { 116, 114 }.Select(c => treasury.GetFormat(c).FormatType).ToArray());
            // A count equal to the distinct count means no code repeats within the domestic or the
            // treasury formats.
            Assert.All(new[] { domestic, treasury }, formats => Assert.Equal(formats.Count, formats.Select(f => f.Code).Distinct().Count()));

            Format afb160 = treasury.GetFormat(110);
            FillRegims.FillRegimsForFormatCode110(afb160);
            Assert.Equal(afb160.Regims.Count, afb160.Regims.Select(r => r.Code).Distinct().Count());
        }
    }
}
