// Stand-in data for COMMONPAY.TOOLS and SERVEROBRLib.currency: ISO countries and currencies come
// from the framework's regions, completed by the IBAN registry of the IbanNet package, which also
// gives the SEPA zone, IBAN structures and the position of the bank identifier.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using IbanNet;
using IbanNet.Registry;

namespace COMMONPAY
{
    static class IsoData
    {
        static readonly Dictionary<string, string[]> Countries = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase);
        static readonly Dictionary<string, string> Currencies = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        internal static readonly HashSet<string> SepaCountries = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        internal static readonly IbanValidator Validator = new IbanValidator();

        static IsoData()
        {
            foreach (CultureInfo c in CultureInfo.GetCultures(CultureTypes.SpecificCultures))
            {
                RegionInfo r;
                try { r = new RegionInfo(c.Name); } catch (ArgumentException) { continue; }
                if (r.TwoLetterISORegionName.Length != 2 || Countries.ContainsKey(r.TwoLetterISORegionName)) continue;
                Countries[r.TwoLetterISORegionName] = new[] { r.EnglishName, r.ISOCurrencySymbol };
                if (r.ISOCurrencySymbol.Length == 3 && !Currencies.ContainsKey(r.ISOCurrencySymbol)) Currencies[r.ISOCurrencySymbol] = r.CurrencyEnglishName;
            }
            foreach (IbanCountry c in IbanRegistry.Default)
            {
                if (!Countries.ContainsKey(c.TwoLetterISORegionName)) Countries[c.TwoLetterISORegionName] = new[] { c.EnglishName, "" };
                if (c.Sepa != null && c.Sepa.IsMember)
                {
                    SepaCountries.Add(c.TwoLetterISORegionName);
                    foreach (string included in c.Sepa.IncludedCountries ?? new string[0]) SepaCountries.Add(included);
                }
            }
        }

        internal static string CountryName(string code) =>
            Countries.TryGetValue((code ?? "").Trim(), out string[] c) ? c[0] : "";

        internal static string CountryCurrency(string code) =>
            Countries.TryGetValue((code ?? "").Trim(), out string[] c) ? c[1] : "";

        internal static IEnumerable<KeyValuePair<string, string>> CurrencyList() => Currencies.OrderBy(c => c.Key, StringComparer.Ordinal);

        internal static string CurrencyName(string code) =>
            Currencies.TryGetValue((code ?? "").Trim(), out string n) ? n : "";

        /// <summary>Minor units of an ISO 4217 currency (2 unless listed).</summary>
        internal static int Decimals(string currency)
        {
            switch ((currency ?? "").Trim().ToUpperInvariant())
            {
                case "BIF": case "CLP": case "DJF": case "GNF": case "ISK": case "JPY": case "KMF": case "KRW": case "PYG":
                case "RWF": case "UGX": case "VND": case "VUV": case "XAF": case "XOF": case "XPF":
                    return 0;
                case "BHD": case "IQD": case "JOD": case "KWD": case "LYD": case "OMR": case "TND":
                    return 3;
                default:
                    return 2;
            }
        }

        internal static string FormatAmount(string currency, double amount)
        {
            int n = Decimals(currency);
            return Math.Round(amount, n, MidpointRounding.AwayFromZero).ToString("F" + n, CultureInfo.InvariantCulture);
        }

        /// <summary>The bank identifier an IBAN (check digits may be "XX") carries, by the structure of its country; "" when unknown.</summary>
        internal static string BankId(string country, string iban)
        {
            string i = (iban ?? "").Replace(" ", "").ToUpperInvariant();
            if (!IbanRegistry.Default.TryGetValue((country ?? "").Trim().ToUpperInvariant(), out IbanCountry c) || c.Bank == null || c.Bank.Length == 0) return "";
            return i.Length >= c.Bank.Position + c.Bank.Length ? i.Substring(c.Bank.Position, c.Bank.Length) : "";
        }
    }
}
