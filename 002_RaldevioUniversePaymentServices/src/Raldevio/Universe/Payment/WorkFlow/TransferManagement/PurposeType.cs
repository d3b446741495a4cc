/*
 * Gives each payment purpose a fixed number stored in a short, so a purpose is kept and compared
 * by that number. The values step by ten from 0 to 160, then by one from 300 to 315.
 */
using System;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
    /// <summary>
    /// Purpose Type for Payment
    /// </summary>
    public enum PurposeType : short
    {
        /// <summary>
        /// None is zero, so a PurposeType field that is never assigned reads as None.
        /// </summary>
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        HousingBenefit = 40,
        Standard = 50,
        FamilyAllowances = 60,
        IncomeSubstitutionBenefit = 70,
        PublicAuthorityPayments = 80,
        SecretarialOffice = 90,
        ProcedureSecretarialOffice = 100,
        ExpenseAccount = 110,
        ElectricityPayment = 120,
        VATPayment = 130,
        HouseRevenue = 140,
        IntFXMarketTransaction = 150,
        Other = 160,
        /// <summary>
        /// A new member needs a number no other member uses, since a cast from a stored number
        /// finds the member by value.
        /// </summary>
        CashManagementTransfer = 300,
        TradeSettlementPayment = 301,
        Dividend = 302,
        Hedging = 303,
        IntraCompanyPayment = 304,
        Interest = 305,
        Loan = 306,
        Securities = 307,
        SocialSecurityBenefit = 308,
        TaxPayment = 309,
        Trade = 310,
        ValueAddedTaxPayment = 311,
        WithHolding = 312,
        Treasury = 313,
        SettledViaNetSettlementSystem = 314,
        PayEquivalentInCurrency = 315
    }
}
