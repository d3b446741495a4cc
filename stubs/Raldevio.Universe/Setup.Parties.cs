// Stand-in for the Raldevio Universe setup services (companies, branches, currencies, countries, third
// parties, bank accounts, account ids, security): each manager reads its table of the `universe` database
// (db/30_universe_setup.sql), transaction numbers come from its sequence; security, calendars and sealing are
// plain stand-ins.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Kernel
{
    /// <summary>Postal address of a party.</summary>
    [Serializable]
    public class Address
    {
        public Address() { }
        public Address(object owner) { }
        public string StreetAddress1 { get; set; }
        public string StreetAddress2 { get; set; }
        public string CityZip { get; set; }
        public string Area { get; set; }
        public string CountryCode { get; set; }
    }
}

namespace Raldevio.Universe.Setup.Services.CompanyManagement
{
    using Raldevio.Universe.Kernel;

    [TableBinding("COMPANY", "CMP_CODE")]
    public class Company : BaseEntity
    {
        [TableBinding("COMPANY", "CMP_CODE")] public string Code { get; set; }
        [TableBinding("COMPANY", "DESCRIPTION")] public string Description { get; set; }
        [TableBinding("COMPANY", "NON_RESIDENT")] public bool IsNonResident { get; set; }
        [TableBinding("COMPANY", "INTERCHANGE_ISSUER")] public bool IsInterchangeIssuer { get; set; }
        [TableBinding("COMPANY", "STREET1", "StreetAddress1"), TableBinding("COMPANY", "STREET2", "StreetAddress2"), TableBinding("COMPANY", "CITY_ZIP", "CityZip"), TableBinding("COMPANY", "AREA", "Area"), TableBinding("COMPANY", "COUNTRY_CODE", "CountryCode")]
        public Address Address { get; set; } = new Address();
    }
    public class CompanyFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter;
        public CompanyFilter() { CodeFilter = CreateFieldExpression(TypeDescriptor.String, "COMPANY", "CMP_CODE", "CodeFilter"); }
        public override Expression PK_Filter => CodeFilter;
    }
    public class CompanyManager : SetupManager<Company, CompanyFilter, CompanyManager> { }
}

namespace Raldevio.Universe.Setup.Services.Parties
{
    using Raldevio.Universe.Kernel;

    [TableBinding("BRANCH", "BRANCH_CODE")]
    public class Branch : BaseEntity
    {
        [TableBinding("BRANCH", "BRANCH_CODE")] public string Code { get; set; }
        [TableBinding("BRANCH", "BIC_CODE")] public string BicCode { get; set; }
        [TableBinding("BRANCH", "STREET1", "StreetAddress1"), TableBinding("BRANCH", "STREET2", "StreetAddress2"), TableBinding("BRANCH", "CITY_ZIP", "CityZip"), TableBinding("BRANCH", "AREA", "Area"), TableBinding("BRANCH", "COUNTRY_CODE", "CountryCode")]
        public Address Address { get; set; } = new Address();
    }
    public class BranchManager : SetupManager<Branch, SimplePKFilter, BranchManager> { }

    [TableBinding("THIRD_PARTY", "THP_CODE")]
    public class ThirdParty : BaseEntity
    {
        [TableBinding("THIRD_PARTY", "THP_CODE")] public string Code { get; set; }
        [TableBinding("THIRD_PARTY", "DESCRIPTION")] public string Description { get; set; }
        [TableBinding("THIRD_PARTY", "RESIDENT_FLAG")] public bool ResidentFlag { get; set; }
        [TableBinding("THIRD_PARTY", "ADD_IDENTIFIER")] public string AdditionalIdentifier { get; set; }
        [TableBinding("THIRD_PARTY", "STREET1", "StreetAddress1"), TableBinding("THIRD_PARTY", "STREET2", "StreetAddress2"), TableBinding("THIRD_PARTY", "CITY_ZIP", "CityZip"), TableBinding("THIRD_PARTY", "AREA", "Area"), TableBinding("THIRD_PARTY", "COUNTRY_CODE", "CountryCode")]
        public Address Address { get; set; } = new Address();
    }
    public class ThirdPartyFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter;
        public ThirdPartyFilter() { CodeFilter = CreateFieldExpression(TypeDescriptor.String, "THIRD_PARTY", "THP_CODE", "CodeFilter"); }
        public override Expression PK_Filter => CodeFilter;
    }
    public class ThirdPartyManager : SetupManager<ThirdParty, ThirdPartyFilter, ThirdPartyManager> { }
}

namespace Raldevio.Universe.Setup.Services.CurrencyManagement
{
    [TableBinding("CURRENCY", "CUR_CODE")]
    public class Currency : BaseEntity
    {
        [TableBinding("CURRENCY", "CUR_CODE")] public string Code { get; set; }
        [TableBinding("CURRENCY", "DECIMAL_PLACES")] public short DecimalPlaces { get; set; }
        [TableBinding("CURRENCY", "QUOTATION_UNIT")] public int QuotationUnit { get; set; }
        [TableBinding("CURRENCY", "IN_OUT_TYPE")] public Raldevio.Universe.Payment.Core.Services.TransferManagement.CurruncyType InOutType { get; set; }
        [TableBinding("CURRENCY", "CALENDAR_CODE")] public string CalendarCode { get; set; }
    }
    public class CurrencyFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter;
        public CurrencyFilter() { CodeFilter = CreateFieldExpression(TypeDescriptor.String, "CURRENCY", "CUR_CODE", "CodeFilter"); }
        public override Expression PK_Filter => CodeFilter;
    }
    public interface ICurrencyManager
    {
        bool IsEUR(string currencyCode);
    }

    public class CurrencyManager : SetupManager<Currency, CurrencyFilter, CurrencyManager>, ICurrencyManager
    {
        public string CodeEuro => "EUR";
        public bool IsEUR(string currencyCode) => string.Equals(currencyCode, CodeEuro, StringComparison.OrdinalIgnoreCase);
        public Currency GetCurrencyEntity(string code) => GetInstance(code);
    }

    /// <summary>Calendars: only week-ends are closed in this stand-in.</summary>
    public class CalendarManager
    {
        public static CalendarManager Instance { get; } = new CalendarManager();
        public DateTime GetNearestOpenDay(DateTime date, string calendarCode)
        {
            while (date.DayOfWeek == DayOfWeek.Saturday || date.DayOfWeek == DayOfWeek.Sunday) date = date.AddDays(1);
            return date;
        }
    }
}

namespace Raldevio.Universe.Setup.Services.CountryManagement
{
    [TableBinding("COUNTRY", "COUNTRY_CODE")]
    public class Country : BaseEntity
    {
        [TableBinding("COUNTRY", "COUNTRY_CODE")] public string Code { get; set; }
        [TableBinding("COUNTRY", "CUR_CODE")] public string CurrencyCode { get; set; }
        [TableBinding("COUNTRY", "SEPA_FLAG")] public bool IsSEPA { get; set; }
    }
    public interface ICountryManager
    {
        bool IsSEPACountry(string countryCode);
    }

    public class CountryManager : SetupManager<Country, SimplePKFilter, CountryManager>, ICountryManager
    {
        public bool IsSEPACountry(string countryCode)
        {
            var c = string.IsNullOrEmpty(countryCode) ? null : GetInstance(countryCode);
            return c != null && c.IsSEPA;
        }
    }
}

namespace Raldevio.Universe.Setup.Services.Accounts
{
    [TableBinding("BANK_ACCOUNT", "ACC_CODE")]
    public class BankAccountEntity : BaseEntity
    {
        [TableBinding("BANK_ACCOUNT", "ACC_CODE")] public string Code { get; set; }
        [TableBinding("BANK_ACCOUNT", "CMP_CODE")] public string CompanyCode { get; set; }
        [TableBinding("BANK_ACCOUNT", "BRANCH_CODE")] public string BranchCode { get; set; }
        [TableBinding("BANK_ACCOUNT", "COUNTRY_CODE")] public string CountryCode { get; set; }
        [TableBinding("BANK_ACCOUNT", "BIC_CODE")] public string BICCode { get; set; }
        [TableBinding("BANK_ACCOUNT", "CUR_CODE")] public string CurrencyCode { get; set; }
    }
    public class BankAccountFilter : BaseFilter
    {
        public readonly FieldExpression CodeFilter;
        public BankAccountFilter() { CodeFilter = CreateFieldExpression(TypeDescriptor.String, "BANK_ACCOUNT", "ACC_CODE", "CodeFilter"); }
        public override Expression PK_Filter => CodeFilter;
    }
    public class BankAccountManager : SetupManager<BankAccountEntity, BankAccountFilter, BankAccountManager> { }
}

namespace Raldevio.Universe.Setup.Services.PaymentPurposeManagement
{
    [TableBinding("PAYMENT_PURPOSE", "PURPOSE_CODE")]
    public class PaymentPurpose : BaseEntity
    {
        [TableBinding("PAYMENT_PURPOSE", "PURPOSE_CODE")] public string Code { get; set; }
        [TableBinding("PAYMENT_PURPOSE", "DESCRIPTION")] public string Description { get; set; }
    }
    public class PaymentPurposeManager : SetupManager<PaymentPurpose, SimplePKFilter, PaymentPurposeManager> { }
}

namespace Raldevio.Universe.Setup.Services.CashFlowModel
{
    public class TransactionCodeManager : SetupManager<TransactionCode, TransactionCodeFilter, TransactionCodeManager>
    {
        /// <summary>A new transaction number of 13 characters (PAYMENT.PAYMENT_CODE): the transaction code's first
        /// four characters, then the next value of the database's TRANSACTION_NUMBER_SEQ, zero-padded.</summary>
        public static string GenerateTransactionNumber(string companyCode, string transactionCode)
        {
            string prefix = (transactionCode ?? "").Length > 4 ? transactionCode.Substring(0, 4) : transactionCode ?? "";
            return prefix + Convert.ToInt64(Database.Instance.ExecuteScalar("SELECT NEXTVAL(TRANSACTION_NUMBER_SEQ)")).ToString().PadLeft(13 - prefix.Length, '0');
        }
    }

    [TableBinding("BUDGET_CODE", "BUDGET_CODE")]
    public class BudgetCode : BaseEntity { [TableBinding("BUDGET_CODE", "BUDGET_CODE")] public string Code { get; set; } }
    public class BudgetCodeFilter : BaseFilter { }
    public class BudgetCodeManager : SetupManager<BudgetCode, BudgetCodeFilter, BudgetCodeManager> { }

    [TableBinding("ECONOMIC_NATURE", "ECO_CODE")]
    public class EconomicNature : BaseEntity { [TableBinding("ECONOMIC_NATURE", "ECO_CODE")] public string Code { get; set; } }
    public class EconomicNatureFilter : BaseFilter { }
    public class EconomicNatureManager : SetupManager<EconomicNature, EconomicNatureFilter, EconomicNatureManager> { }

    [TableBinding("INTEREST_RATE", "RATE_CODE")]
    public class InterestRate : BaseEntity { [TableBinding("INTEREST_RATE", "RATE_CODE")] public string Code { get; set; } }
    public class InterestRateManager : SetupManager<InterestRate, SimplePKFilter, InterestRateManager> { }
}
