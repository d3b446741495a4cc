
/*
 * Regime names take implicit values from 0 in declaration order, so Option10 is 14 and Option4 is
 * 15. Adding a member anywhere but the end renumbers every member after it.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum RegimsEnum
    {
        Option1,
        Option2,
        Option3,
        Standard,
        PAYEXTCL,
        BankOfNewYork,
        BOA,
        Chase,
        Citibank,
        FirstChicago,
        FirstUnion,
        Mellon,
        Nations,
        Norwest,
        Option10,
        Option4,
        Option5,
        Option6,
        Option7,
        Option8,
        Option9,
        UnionBankOfCA,
        WellsFargo,
        OptionTreasury,
        OptionGrouping,
        BBANOption,
        IBANOption
    }
}
