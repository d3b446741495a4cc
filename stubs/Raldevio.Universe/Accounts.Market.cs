// Stand-in for further Raldevio Universe framework parts that part 002 names: account-id lookup values and
// bank formats (Setup.Services.AccountsID), the currency converter (Market), users, localisation and
// configuration (plain), the framework's own SR texts, and definition constants.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Raldevio.Universe.Setup.Services.AccountsID;

namespace Raldevio.Universe
{
    public enum BoolEnum002 : short { False = 0, True = 1 }
}

namespace Raldevio.Universe.Core.Technical.ConfigurationManagment
{
    public class ConfigurationManager
    {
        public static ConfigurationManager Instance { get; } = new ConfigurationManager();
        /// <summary>Whether texts show their key instead of their value.</summary>
        public BoolEnum002 UseLocalizationConstNameInsteadOfValue { get; set; } = BoolEnum002.False;
    }
}

namespace Raldevio.Universe.Core.Technical.LocalizationManagement
{
    public static class LocalizationManager
    {
        public static CultureInfo CultureInfo { get; set; } = CultureInfo.InvariantCulture;
    }
}

namespace Raldevio.Universe.Core.Security.UserManagement
{
    public class UserManager
    {
        public static UserManager Instance { get; } = new UserManager();
        public int? CurrentUserId { get; set; }
    }
}

namespace Raldevio.Universe.Payment.Core.Services
{
    /// <summary>Texts of the payment core.</summary>
    public static class SR
    {
        public static string Reject_Desc_AccountNotCorrespodentToCompany => "The account does not belong to the company";
    }
}

namespace Raldevio.Universe.Payment.Core.Services.CommonElements
{
    public static class ERR
    {
        public const int Transfer_CannotModifyTransactionIDDefined = 1;
    }

    public static class PaymentDefinitions
    {
        public enum PaymentSetupProfileRelatedFormatTypes { SEPA_CT = 29, SEPA_DD = 31 }
    }

    /// <summary>Checks the identifier of an imported third party.</summary>
    public static class TransferThirdPartyImportProcessor
    {
        /// <summary>Negative when the identifier suits its type, else a reject code.</summary>
        public static int CheckIdentifier(int idType, string identifier)
            => idType != 0 && string.IsNullOrEmpty(identifier) ? (int)CoreRejectCode.MandatoryFieldValueMissing : -1;
    }
}

namespace Raldevio.Universe.Payment.Core.Services.Extentions
{
    public enum CurrExchRateType { PopExchRateType_SpotCurrency = 1 }
    public enum CurrExchRateDirection { ERD_ToLocalAmount = 1 }

    /// <summary>Countries outside the EEA that belong to the French SEPA zone.</summary>
    public static class FrenchAdditionalSEPAzone
    {
        public static readonly string[] Countries = { "GP", "MQ", "GF", "RE", "YT", "PM", "BL", "MF", "MC" };
    }
}

namespace Raldevio.Universe.Setup.Services.Parties
{
    public static class AdditionalIDType
    {
        public static bool IsTypeInList(short type) => type >= 0 && type <= 9;
    }
}

namespace Raldevio.Universe.Market.Services.CurrencyManagement
{
    using Raldevio.Universe.Payment.Core.Services.Extentions;

    /// <summary>Converts amounts between currencies (plain stand-in of the market module: rate 1).</summary>
    public class CurrencyConverter
    {
        public static CurrencyConverter Instance { get; } = new CurrencyConverter();
        public decimal GetConvertedAmount(decimal amount, string fromCurrency, string toCurrency, DateTime date, CurrExchRateType type, CurrExchRateDirection direction, ref double rate)
        { rate = 1; return amount; }
    }
}

namespace Raldevio.Universe.Setup.Services.AccountsID
{
    public enum AccountIDOwner { Headquarters = 0, ThirdParty = 1 }

    /// <summary>A bank account format of a country.</summary>
    public class BAFormat { public int ID { get; set; } }

    public class BafManager
    {
        public static BafManager Instance { get; } = new BafManager();
        public BAFormat GetFormatDefaultForCountry(string countryCode) => string.IsNullOrEmpty(countryCode) ? null : new BAFormat { ID = 1 };
    }

    /// <summary>Account id (RIB/IBAN) of a group bank account.</summary>
    public class AccountIDBank : AccountIDThirdParty
    {
        public AccountIDItem DefaultItem { get; set; } = new AccountIDItem();
    }

    public class AccountIDItem { public int ItemID { get; set; } }

    /// <summary>The parts of an account lookup text: id;account;item type;owner;format.</summary>
    public class AccountIDLookupValues
    {
        public int AccId { get; set; }
        public string Account { get; set; }
        public BafItemType bafItemType { get; set; }
        public object Owner { get; set; }
        public int BafId { get; set; }
        public override string ToString() => string.Join(";", AccId, Account, (int)bafItemType, Owner, BafId);
        public static AccountIDLookupValues GetLookupValue(string value)
        {
            string[] p = (value ?? "").Split(';');
            var r = new AccountIDLookupValues();
            if (p.Length > 0 && int.TryParse(p[0], out int id)) r.AccId = id;
            if (p.Length > 1) r.Account = p[1].Length == 0 ? null : p[1];
            if (p.Length > 2 && int.TryParse(p[2], out int t)) r.bafItemType = (BafItemType)t;
            if (p.Length > 3) r.Owner = p[3];
            if (p.Length > 4 && int.TryParse(p[4], out int f)) r.BafId = f;
            return r;
        }
    }
}
