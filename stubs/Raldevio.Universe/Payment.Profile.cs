// Stand-in for the Raldevio Universe payment core's format, message and helper definitions
// (Raldevio.Universe.Payment.Core.Services.*): bank format numbers per category (the same numbers the
// part's format catalog registers, so the validator factory's dispatch agrees with the profiles),
// validation message texts, and string/enum helpers.
using System;
using System.Linq;

namespace Raldevio.Universe
{
    public static class ValueExtensions
    {
        /// <summary>Whether the value is one of the given values.</summary>
        public static bool IsIn<T>(this T value, params T[] values) => values != null && values.Contains(value);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.Extentions
{
    public static class StringExt
    {
        /// <summary>Whether the text is longer than the given length (35 by default).</summary>
        public static bool IsStringTooLong(this string value, int maxLength = 35) => value != null && value.Length > maxLength;
        /// <summary>Ordinal comparison in which null and empty are equal.</summary>
        public static bool IsEqualTo(this string value, string other) => string.Equals(value ?? "", other ?? "", StringComparison.Ordinal);
    }
}

namespace Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement
{
    public enum DomTransFormat
    {
        SWIFT_MT100Dom = 5, SWIFT_MT102Dom = 6, TransferOrderTT = 7, PAYORD = 8, AFB160 = 10, DTAUS = 11, CLIEOP3 = 12, TT = 13,
        CBI_PC = 14, PS2 = 15, AEB34 = 16, TO_T = 17, ACH_CCD = 18, CIRI128 = 22, ACH_CCDP = 23, ACH_PPD = 24, ACH_CTX = 25,
        AEB34_1 = 26, AEB34_12 = 27, SCTDOM = 29, SWIFT_MT101 = 30, SWIFT_MT101_Dom = 31, XML_VDOM = 32,
        AEB34_REJECTED_FILE = 40, AEB34_REJECTED_REP_FILE, AEB34_1_REJECTED_FILE, AEB34_1_REJECTED_REP_FILE,
        AEB34_12_REJECTED_FILE, AEB34_12_REJECTED_REP_FILE, Payorder_REJECTED_FILE, Payorder_REJECTED_REP_FILE,
        AFB320VF = 827
    }
    public enum TresTransFormat { SWIFT_MT101 = 101, PAYORD = 108, AFB160 = 110, DTAUS = 111, AEB34 = 116, ACH_CCD = 118, SCTDOM = 129, ISO_XML_VTS = 130, AFB320VF = 727 }
    public enum IntTransFormat { SWIFT_MT101 = 1, PAYORD = 2, AFB320 = 3, DTAZV = 4, AEB34_1 = 26, AEB34_12 = 27, RFT = 28, SCTINT = 29, XML = 30 }
    public enum IntTresTransFormat { SWIFT_MT101 = 101, PAYORD = 102, AFB320 = 103, DTAZV = 104, SCTINT = 129, ISO_XML_VTSI = 130 }
    public enum ComTransFormat { COMM_PAYEXT96A = 19, COMM_PAYEXT912 = 20, COMM_VIRCOM400 = 21 }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement
{
    /// <summary>Priorities of format rules.</summary>
    public static class Rule
    {
        public const short Priority1 = 10, Priority2 = 20, Priority3 = 30, Priority4 = 40, Priority5 = 50, Priority6 = 60;
    }

    /// <summary>Texts of the format rules' warnings.</summary>
    public class ValidationMessages
    {
        public string AllocationOfCharges => "The allocation of charges is not allowed for this format";
        public string AllocationOfChargesIsNotCorrect => "The allocation of charges is not correct";
        public string ApplicantAndPayer => "The applicant must be the payer";
        public string ApplicantAndPayerInterchangeIssuerFlag => "The applicant and the payer must not both be interchange issuers";
        public string CountryCodeMandatory => "The country code is required";
        public string CountryIsNotCorrect => "The country is not correct";
        public string CreditAccountIDtype => "The credit account id type is not allowed";
        public string DebitAccountIDtype => "The debit account id type is not allowed";
        public string EconomicTypeMandatory => "The economic type is required";
        public string FreeTextShouldBeEmpty => "The free text should be empty";
        public string InterestMarginShouldBeZero => "The interest margin should be zero";
        public string IssuingBranchAndDebitAccountBranch => "The issuing branch must be the debit account's branch";
        public string PaymentMode => "The method of payment is not allowed for this format";
        public string PurposeForLargeAmounts => "The purpose is not allowed for large amounts";
        public string Reason => "The reason is not correct";
    }

    /// <summary>Names of the transfer fields used in the warnings.</summary>
    public static class CommonMessages
    {
        public const string CommercialFunction = "Commercial function", CountryCode = "Country code", EconomicCode = "Economic code",
            InterestRate = "Interest rate", Reason = "Reason", Reference = "Reference", TransactionAmount = "Transaction amount";
    }
}
