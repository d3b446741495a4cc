/*
 * Apart from FormatProtocolSets, every enum here is named Kind_Scope_Format and lists the codes of
 * one kind of payment setting (method of payment, purpose, reminder mode, bank reminder mode) for
 * one format. All are backed by short and give each member an explicit number, so reordering
 * members leaves stored values unchanged. Within one kind, a member name keeps its number across
 * formats: Standard is 10 in every MethodOfPayment enum and 50 in every Purpose enum. A number
 * alone does not identify a member, though: 110 is CashierCheque in MethodOfPayment_Dom_AEB34 but
 * CheckCollectionClientLetterCourier in MethodOfPayment_Int_DTAZV.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements.Formats
{
    /// <summary>
    /// Only None = 0 is named here, as in every BankReminderMode enum except the two DTAZV ones.
    /// Casting any other short to this type still compiles, but Enum.IsDefined reports the result
    /// as undefined.
    /// </summary>
    public enum BankReminderMode_Dom_PS2 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Dom_SCTDOM : short
    {
        None = 0,
    }

    public enum BankReminderMode_Dom_XML_VDOM : short
    {
        None = 0,
    }

    public enum BankReminderMode_IntTre_AFB320 : short
    {
        None = 0,
    }

    /// <summary>
    /// None = 0 and Phone through Other in steps of ten (10 to 60) match the numbers the
    /// ReminderMode enums use for the same names. A value therefore keeps its member name when cast
    /// through short between this enum and ReminderMode_IntTre_DTAZV.
    /// </summary>
    public enum BankReminderMode_IntTre_DTAZV : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum BankReminderMode_IntTre_ISO_XML_VTSI : short
    {
        None = 0,
    }

    public enum BankReminderMode_IntTre_MT101 : short
    {
        None = 0,
    }

    public enum BankReminderMode_IntTre_PAYORD : short
    {
        None = 0,
    }

    public enum BankReminderMode_Int_AEB34_1 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Int_AFB320 : short
    {
        None = 0,
    }

    /// <summary>
    /// Same members and numbers as BankReminderMode_IntTre_DTAZV, so a value cast from one to the
    /// other keeps its name.
    /// </summary>
    public enum BankReminderMode_Int_DTAZV : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum BankReminderMode_Int_MT101 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Int_PAYORD : short
    {
        None = 0,
    }

    public enum BankReminderMode_Int_RFT : short
    {
        None = 0,
    }

    public enum BankReminderMode_Int_SCTINT : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_ACH_CCD : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_AEB34 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_AFB160 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_AFB320VF : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_DTAUS : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_ISO_XML_VTS : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_MT101 : short
    {
        None = 0,
    }

    public enum BankReminderMode_Tre_PAYORD : short
    {
        None = 0,
    }

    /// <summary>
    /// Global = 0 and Vcom_ext = 1 are the reverse of ProtocolSetsEnum, where VCOM_EXT is 0 and
    /// GLOBAL is 1. Casting between the two swaps the set, so they match by name, not by number.
    /// </summary>
    public enum FormatProtocolSets : short
    {
        Global = 0,
        Vcom_ext = 1,
    }

    /// <summary>
    /// Only None = 0 is defined, as in both AEB34_12 MethodOfPayment enums.
    /// </summary>
    public enum MethodOfPayment_Com_PAYEXT912 : short
    {
        None = 0,
    }

    /// <summary>
    /// No member has the value 0. A default(MethodOfPayment_Com_PAYEXT96A), and any field of this
    /// type left unassigned, therefore holds 0, which Enum.IsDefined reports as undefined and
    /// ToString renders as "0". The same holds for every enum here whose lowest member is 10.
    /// </summary>
    public enum MethodOfPayment_Com_PAYEXT96A : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Com_VIRCOM400 : short
    {
        Standard = 10,
        Check = 20,
    }

    public enum MethodOfPayment_Dom_ACH_CCD : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_ACH_CCDP : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_ACH_CTX : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_ACH_PPD : short
    {
        Standard = 10,
    }

    /// <summary>
    /// Besides Standard and Check, this enum uses 110, 120 and 130. Other MethodOfPayment enums
    /// give 110 and 120 to different members (the DTAZV ones), so these codes only make sense
    /// together with the enum type.
    /// </summary>
    public enum MethodOfPayment_Dom_AEB34 : short
    {
        Standard = 10,
        Check = 20,
        CashierCheque = 110,
        Draft = 120,
        DraftLetter = 130,
    }

    public enum MethodOfPayment_Dom_AEB34_1 : short
    {
        Standard = 10,
        Check = 20,
    }

    public enum MethodOfPayment_Dom_AEB34_12 : short
    {
        None = 0,
    }

    public enum MethodOfPayment_Dom_AFB160 : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_AFB320VF : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_CBI_PC : short
    {
        None = 0,
        Standard = 10,
    }

    /// <summary>
    /// The Check variants run 20 to 60 and the PostalAllotment variants 70 to 100, in steps of ten.
    /// The range 60 to 100 overlaps the CheckCollection codes of the DTAZV enums, which carry
    /// different names.
    /// </summary>
    public enum MethodOfPayment_Dom_CIRI128 : short
    {
        Standard = 10,
        Check = 20,
        CheckSendBneficiary = 30,
        CheckSendAndPayBeneficiary = 40,
        CheckRemitOrderingCustomer = 50,
        CheckRemitOrderingCustomerAndPay = 60,
        PostalAllotmentPresentPayBeneficiary = 70,
        PostalAllotmentPayRecipient = 80,
        PostalAllotmentPayDomicile = 90,
        PostalAllotmentPresentPayBeneficiaryAndPayer = 100,
    }

    public enum MethodOfPayment_Dom_CLIEOP3 : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_DTAUS : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_MT100 : short
    {
        Standard = 10,
        Check = 20,
    }

    /// <summary>
    /// Unlike MethodOfPayment_Dom_MT100 and MethodOfPayment_Dom_MT102, this enum names 0 as None,
    /// so a default value of this type is a defined member.
    /// </summary>
    public enum MethodOfPayment_Dom_MT101 : short
    {
        None = 0,
        Standard = 10,
        Check = 20,
    }

    public enum MethodOfPayment_Dom_MT102 : short
    {
        Standard = 10,
        Check = 20,
    }

    public enum MethodOfPayment_Dom_PAYORD : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_PS2 : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_SCTDOM : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Dom_XML_VDOM : short
    {
        Standard = 10,
        Check = 20,
    }

    public enum MethodOfPayment_IntTre_AFB320 : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    /// <summary>
    /// Codes jump from 30 to 60, so 40 and 50, which MakeAvailable and BankersDraft take in other
    /// MethodOfPayment enums, are not members here. MethodOfPayment_Int_DTAZV repeats this list
    /// with the same numbers.
    /// </summary>
    public enum MethodOfPayment_IntTre_DTAZV : short
    {
        None = 0,
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        CheckCollectionLetter = 60,
        CheckCollectionCourier = 70,
        CheckCollectionLetterCourier = 80,
        CheckCollectionClientLetter = 90,
        CheckCollectionClientCourier = 100,
        CheckCollectionClientLetterCourier = 110,
        TransferAmountLess50000Euros = 120,
    }

    /// <summary>
    /// MakeAvailable keeps the number 40 it has in the PAYORD and Int_XML enums, even though 20 and
    /// 30 are absent here. Numbers within one enum are therefore not consecutive.
    /// </summary>
    public enum MethodOfPayment_IntTre_ISO_XML_VTSI : short
    {
        None = 0,
        Standard = 10,
        MakeAvailable = 40,
    }

    public enum MethodOfPayment_IntTre_MT101 : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    public enum MethodOfPayment_IntTre_PAYORD : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        MakeAvailable = 40,
        BankersDraft = 50,
    }

    public enum MethodOfPayment_IntTre_SCTINT : short
    {
        None = 0,
        Standard = 10,
    }

    public enum MethodOfPayment_Int_AEB34_1 : short
    {
        Standard = 10,
        PayerBankCheck = 20,
    }

    public enum MethodOfPayment_Int_AEB34_12 : short
    {
        None = 0,
    }

    public enum MethodOfPayment_Int_AFB320 : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    public enum MethodOfPayment_Int_DTAZV : short
    {
        None = 0,
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        CheckCollectionLetter = 60,
        CheckCollectionCourier = 70,
        CheckCollectionLetterCourier = 80,
        CheckCollectionClientLetter = 90,
        CheckCollectionClientCourier = 100,
        CheckCollectionClientLetterCourier = 110,
        TransferAmountLess50000Euros = 120,
    }

    public enum MethodOfPayment_Int_MT101 : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    public enum MethodOfPayment_Int_PAYORD : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        MakeAvailable = 40,
        BankersDraft = 50,
    }

    public enum MethodOfPayment_Int_RFT : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    public enum MethodOfPayment_Int_SCTINT : short
    {
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
    }

    public enum MethodOfPayment_Int_XML : short
    {
        None = 0,
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        MakeAvailable = 40,
    }

    public enum MethodOfPayment_Tre_ACH_CCD : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_AEB34 : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_AFB160 : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_AFB320VF : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_DTAUS : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_ISO_XML_VTS : short
    {
        None = 0,
        Standard = 10,
    }

    /// <summary>
    /// SweepAccount, TopAccount and ZeroBalanceAccount take 140 to 160, numbers that no other
    /// MethodOfPayment enum uses. They continue past DraftLetter = 130 in
    /// MethodOfPayment_Dom_AEB34.
    /// </summary>
    public enum MethodOfPayment_Tre_MT101 : short
    {
        None = 0,
        Standard = 10,
        Check = 20,
        SweepAccount = 140,
        TopAccount = 150,
        ZeroBalanceAccount = 160,
    }

    public enum MethodOfPayment_Tre_PAYORD : short
    {
        Standard = 10,
    }

    public enum MethodOfPayment_Tre_SCTDOM : short
    {
        None = 0,
        Standard = 10,
    }

    /// <summary>
    /// Purpose codes here are Salary 10, Supplier 20, Retirement 30 and Standard 50. The number 40
    /// is absent; it is HousingBenefit in the AFB160 Purpose enums.
    /// </summary>
    public enum Purpose_Dom_ACH_CCD : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_ACH_CCDP : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_ACH_CTX : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_ACH_PPD : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    /// <summary>
    /// There is no None member, so 0 is not a defined value of this type. Purpose_Tre_AEB34 has the
    /// same three members.
    /// </summary>
    public enum Purpose_Dom_AEB34 : short
    {
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
    }

    /// <summary>
    /// Supplier (20) is missing and Other takes 160, the same members as Purpose_Int_AEB34_1. The
    /// number 160 is also ZeroBalanceAccount in MethodOfPayment_Tre_MT101, a different enum kind.
    /// </summary>
    public enum Purpose_Dom_AEB34_1 : short
    {
        Salary = 10,
        Retirement = 30,
        Other = 160,
    }

    public enum Purpose_Dom_AEB34_12 : short
    {
        None = 0,
    }

    public enum Purpose_Dom_AFB160 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        HousingBenefit = 40,
        Standard = 50,
    }

    public enum Purpose_Dom_AFB320VF : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_CBI_PC : short
    {
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    /// <summary>
    /// Of the codes 60 to 110, all but PublicAuthorityPayments (80) appear in no other Purpose
    /// enum.
    /// </summary>
    public enum Purpose_Dom_CIRI128 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
        FamilyAllowances = 60,
        IncomeSubstitutionBenefit = 70,
        PublicAuthorityPayments = 80,
        SecretarialOffice = 90,
        ProcedureSecretarialOffice = 100,
        ExpenseAccount = 110,
    }

    public enum Purpose_Dom_CLIEOP3 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_DTAUS : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_MT100 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    /// <summary>
    /// Declaration order is not numeric order here: PublicAuthorityPayments = 80 comes before
    /// Retirement = 30. Enum.GetValues and Enum.GetNames sort by value, so lists built from them
    /// show Retirement first. The 300 block runs without gaps from CashManagementTransfer = 300 to
    /// PayEquivalentInCurrency = 315.
    /// </summary>
    public enum Purpose_Dom_MT101 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        PublicAuthorityPayments = 80,
        Retirement = 30,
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
        PayEquivalentInCurrency = 315,
    }

    public enum Purpose_Dom_MT102 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_PAYORD : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Dom_PS2 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Standard = 50,
    }

    /// <summary>
    /// Standard = 50 and PublicAuthorityPayments = 80 are declared before Retirement = 30, so
    /// Enum.GetValues returns them in a different order from the source. The 300 block stops at
    /// WithHolding = 312.
    /// </summary>
    public enum Purpose_Dom_SCTDOM : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Standard = 50,
        PublicAuthorityPayments = 80,
        Retirement = 30,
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
    }

    /// <summary>
    /// Compared with Purpose_Dom_SCTDOM, this enum has no Standard, no IntraCompanyPayment (304)
    /// and nothing from 309 to 312, so its numbers skip those values.
    /// </summary>
    public enum Purpose_Dom_XML_VDOM : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        PublicAuthorityPayments = 80,
        CashManagementTransfer = 300,
        TradeSettlementPayment = 301,
        Dividend = 302,
        Hedging = 303,
        Interest = 305,
        Loan = 306,
        Securities = 307,
        SocialSecurityBenefit = 308,
    }

    /// <summary>
    /// None, IntraCompanyPayment = 304 and Treasury = 313 make up the whole enum.
    /// Purpose_IntTre_ISO_XML_VTSI, Purpose_IntTre_SCTINT, Purpose_Tre_ISO_XML_VTS and
    /// Purpose_Tre_SCTDOM have the same three members.
    /// </summary>
    public enum Purpose_IntTre : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
    }

    public enum Purpose_IntTre_ISO_XML_VTSI : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
    }

    public enum Purpose_IntTre_SCTINT : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
    }

    public enum Purpose_Int_AEB34_1 : short
    {
        Salary = 10,
        Retirement = 30,
        Other = 160,
    }

    public enum Purpose_Int_AEB34_12 : short
    {
        None = 0,
    }

    /// <summary>
    /// Only None is defined, as in Purpose_Int_DTAZV, Purpose_Int_MT101, Purpose_Int_PAYORD,
    /// Purpose_Int_RFT and Purpose_Int_AEB34_12.
    /// </summary>
    public enum Purpose_Int_AFB320 : short
    {
        None = 0,
    }

    public enum Purpose_Int_DTAZV : short
    {
        None = 0,
    }

    public enum Purpose_Int_MT101 : short
    {
        None = 0,
    }

    public enum Purpose_Int_PAYORD : short
    {
        None = 0,
    }

    public enum Purpose_Int_RFT : short
    {
        None = 0,
    }

    public enum Purpose_Int_SCTINT : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Standard = 50,
        PublicAuthorityPayments = 80,
        Retirement = 30,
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
    }

    /// <summary>
    /// Matches Purpose_Int_SCTINT except that Standard (50) and IntraCompanyPayment (304) are
    /// absent.
    /// </summary>
    public enum Purpose_Int_XML : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        PublicAuthorityPayments = 80,
        CashManagementTransfer = 300,
        TradeSettlementPayment = 301,
        Dividend = 302,
        Hedging = 303,
        Interest = 305,
        Loan = 306,
        Securities = 307,
        SocialSecurityBenefit = 308,
        TaxPayment = 309,
        Trade = 310,
        ValueAddedTaxPayment = 311,
        WithHolding = 312,
    }

    public enum Purpose_Tre_ACH_CCD : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Tre_AEB34 : short
    {
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
    }

    /// <summary>
    /// HousingBenefit = 40 is declared after Standard = 50, the reverse of Purpose_Dom_AFB160.
    /// Members and values are the same in both; only the order differs.
    /// </summary>
    public enum Purpose_Tre_AFB160 : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
        HousingBenefit = 40,
    }

    public enum Purpose_Tre_AFB320VF : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Tre_ISO_XML_VTS : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
    }

    /// <summary>
    /// PayEquivalentInCurrency = 315 is added to the IntraCompanyPayment and Treasury pair.
    /// Purpose_Dom_MT101 is the only other enum here with 315.
    /// </summary>
    public enum Purpose_Tre_MT101 : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
        PayEquivalentInCurrency = 315,
    }

    public enum Purpose_Tre_PAYORD : short
    {
        None = 0,
        Salary = 10,
        Supplier = 20,
        Retirement = 30,
        Standard = 50,
    }

    public enum Purpose_Tre_SCTDOM : short
    {
        None = 0,
        IntraCompanyPayment = 304,
        Treasury = 313,
    }

    /// <summary>
    /// Only None = 0 is defined. Many ReminderMode enums here are like this, while others add
    /// channels from Phone = 10 upward.
    /// </summary>
    public enum ReminderMode_Dom_ACH_CCD : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_ACH_CCDP : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_ACH_CTX : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_ACH_PPD : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_AEB34 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_AEB34_1 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_AFB160 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_AFB320VF : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_CBI_PC : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_CIRI128 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_CLIEOP3 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_DTAUS : short
    {
        None = 0,
    }

    /// <summary>
    /// This is the full channel set, None plus Phone through Other at 10 to 60. It uses the same
    /// numbers as every other ReminderMode and BankReminderMode enum that has these names.
    /// </summary>
    public enum ReminderMode_Dom_MT100 : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    /// <summary>
    /// Only None and Phone = 10 exist. Every MT101 ReminderMode enum, whatever its scope, has
    /// exactly this pair.
    /// </summary>
    public enum ReminderMode_Dom_MT101 : short
    {
        None = 0,
        Phone = 10,
    }

    public enum ReminderMode_Dom_MT102 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_PAYORD : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_PS2 : short
    {
        None = 0,
    }

    public enum ReminderMode_Dom_SCTDOM : short
    {
        None = 0,
    }

    /// <summary>
    /// Only None, Phone and Telex exist, so any value other than 0, 10 or 20 has no member here.
    /// </summary>
    public enum ReminderMode_Dom_XML_VDOM : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
    }

    public enum ReminderMode_IntTre_AFB320 : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_IntTre_DTAZV : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_IntTre_ISO_XML_VTSI : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_IntTre_MT101 : short
    {
        None = 0,
        Phone = 10,
    }

    public enum ReminderMode_IntTre_PAYORD : short
    {
        None = 0,
    }

    /// <summary>
    /// This enum has the full channel set, while BankReminderMode_Int_AEB34_1 has only None. A
    /// value above 0 here does not become a defined member when cast to the bank enum.
    /// </summary>
    public enum ReminderMode_Int_AEB34_1 : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Int_AEB34_12 : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Int_AFB320 : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Int_DTAZV : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Int_MT101 : short
    {
        None = 0,
        Phone = 10,
    }

    public enum ReminderMode_Int_PAYORD : short
    {
        None = 0,
    }

    public enum ReminderMode_Int_RFT : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Int_SCTINT : short
    {
        None = 0,
        Phone = 10,
        Telex = 20,
        Cable = 30,
        SWIFT = 40,
        Fax = 50,
        Other = 60,
    }

    public enum ReminderMode_Tre_ACH_CCD : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_AEB34 : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_AFB160 : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_AFB320VF : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_DTAUS : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_ISO_XML_VTS : short
    {
        None = 0,
    }

    public enum ReminderMode_Tre_MT101 : short
    {
        None = 0,
        Phone = 10,
    }

    /// <summary>
    /// Every PAYORD reminder enum in this file, ReminderMode and BankReminderMode alike, defines
    /// only None.
    /// </summary>
    public enum ReminderMode_Tre_PAYORD : short
    {
        None = 0,
    }
}
