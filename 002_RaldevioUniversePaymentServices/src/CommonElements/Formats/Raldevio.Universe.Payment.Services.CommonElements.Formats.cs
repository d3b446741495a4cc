/*
 * Declares per-format enums, all backed by short, that narrow the charge-allocation and
 * bank-reminder choices to the ones each payment format accepts. The prefixes group them into
 * domestic, international, commercial, treasury and international-treasury families. In every
 * allocation enum a name keeps one number: None 0, Issuer 10, Beneficiary 20, IssuerAndBeneficiary
 * 30, IssuerBank 40. These match DomesticAllocationOfCharges and InternationalAllocationOfCharges,
 * so a value cast through short into another of these types keeps its meaning when the target
 * declares it. The enums hold no logic; a format's allowed set is just the members it declares.
 */
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services;

namespace Raldevio.Universe.Payment.Services.CommonElements.Formats
{
    /// <summary>
    /// Full domestic set. Apart from the MT100 variant, it is the only domestic allocation enum
    /// that names IssuerBank. Formats that declare only None allow no allocation beyond the zero
    /// value.
    /// </summary>
    public enum AllocationOfCharges_Dom : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30, IssuerBank = 40 }
    public enum AllocationOfCharges_Dom_PAYORD : short { None = 0 }
    /// <summary>
    /// MT100 leaves out Issuer and IssuerAndBeneficiary, so casting 10 or 30 to this type gives a
    /// value that Enum.IsDefined rejects.
    /// </summary>
    public enum AllocationOfCharges_Dom_MT100 : short { None = 0, Beneficiary = 20, IssuerBank = 40 }
    public enum AllocationOfCharges_Dom_MT101 : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Dom_MT102 : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Dom_CIRI128 : short { None = 0, Issuer = 10, Beneficiary = 20 }
    public enum AllocationOfCharges_Dom_SCTDOM : short { None = 0 }
    public enum AllocationOfCharges_Dom_PS2 : short { None = 0 }
    public enum AllocationOfCharges_Dom_DTAUS : short { None = 0 }
    /// <summary>
    /// The AEB34 variants declare no zero member, so default(AllocationOfCharges_Dom_AEB34) and an
    /// unset field of this type hold 0, which is not a named value here.
    /// </summary>
    public enum AllocationOfCharges_Dom_AEB34 : short { Issuer = 10, Beneficiary = 20 }
    public enum AllocationOfCharges_Dom_AEB34_1 : short { Issuer = 10, Beneficiary = 20 }
    public enum AllocationOfCharges_Dom_AEB34_12 : short { Issuer = 10, Beneficiary = 20 }
    public enum AllocationOfCharges_Dom_AFB160 : short { None = 0 }
    public enum AllocationOfCharges_Dom_AFB320VF : short { None = 0 }
    public enum AllocationOfCharges_Dom_CBI_PC : short { None = 0 }
    public enum AllocationOfCharges_Dom_ACH_PPD : short { None = 0 }
    public enum AllocationOfCharges_Dom_ACH_CCD : short { None = 0 }
    public enum AllocationOfCharges_Dom_ACH_CCDP : short { None = 0 }
    public enum AllocationOfCharges_Dom_ACH_CTX : short { None = 0 }


    /// <summary>
    /// Generic international set; unlike most of the format-specific Int_ enums below, it names
    /// None.
    /// </summary>
    public enum AllocationOfCharges_Int : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }

    public enum AllocationOfCharges_Com : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Com_VIRCOM400 : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Com_PAYEXT912 : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    /// <summary>
    /// PAYEXT96A allows only Issuer and has no zero member, so 0 is never a named value of this
    /// type.
    /// </summary>
    public enum AllocationOfCharges_Com_PAYEXT96A : short { Issuer = 10 }

    public enum AllocationOfCharges_Tre_PAYORD : short { None = 0 }
    public enum AllocationOfCharges_Tre_AEB34 : short { Issuer = 10, Beneficiary = 20 }
    public enum AllocationOfCharges_Tre_MT101 : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Tre_ISO_XML_VTS : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Tre_ACH_CCD : short { None = 0 }
    public enum AllocationOfCharges_Tre_DTAUS : short { None = 0 }
    public enum AllocationOfCharges_Tre_SCTDOM : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Tre_AFB320VF : short { None = 0 }
    public enum AllocationOfCharges_Tre_AFB160 : short { None = 0 }



    /// <summary>
    /// Generic international-treasury set, with the same four members and numbers as
    /// AllocationOfCharges_Int.
    /// </summary>
    public enum AllocationOfCharges_IntTre : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }

    public enum AllocationOfCharges_IntTre_PAYORD : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_IntTre_AFB320 : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_IntTre_MT101 : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_IntTre_ISO_XML_VTSI : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_IntTre_SCTINT : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }

    
    public enum AllocationOfCharges_IntTre_DTAZV : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }


    public enum AllocationOfCharges_Int_RFT : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Int_PAYORD : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }

    public enum AllocationOfCharges_Int_DTAZV : short { None = 0, Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Int_MT101 : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Int_SCTINT : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Int_AFB320 : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    public enum AllocationOfCharges_Int_AEB34_1 : short { Issuer = 10, Beneficiary = 20, IssuerAndBeneficiary = 30 }
    /// <summary>
    /// The international AEB34_12 allows only the joint split, while the domestic AEB34_12 allows
    /// Issuer or Beneficiary but never both.
    /// </summary>
    public enum AllocationOfCharges_Int_AEB34_12 : short { None = 0, IssuerAndBeneficiary = 30 }

    public enum AllocationOfCharges_Dom_CLIEOP3 : short { None = 0 }

    /// <summary>
    /// Bank reminder modes per domestic format; every one except MT100 declares only None.
    /// </summary>
    public enum BankReminderMode_Dom_DTAUS : short { None = 0 }
    public enum BankReminderMode_Dom_CIRI128 : short { None = 0 }
    public enum BankReminderMode_Dom_PAYORD : short { None = 0 }
    /// <summary>
    /// MT100 alone names reminder channels, numbered in steps of ten from Phone 10 to Other 60,
    /// with None as the zero value.
    /// </summary>
    public enum BankReminderMode_Dom_MT100 : short { None = 0, Phone = 10, Telex = 20, Cable = 30, SWIFT = 40, Fax = 50, Other = 60 }
    public enum BankReminderMode_Dom_MT101 : short { None = 0 }
    public enum BankReminderMode_Dom_MT102 : short { None = 0 }
    public enum BankReminderMode_Dom_CLIEOP3 : short { None = 0 }
    public enum BankReminderMode_Dom_AEB34 : short { None = 0 }
    public enum BankReminderMode_Dom_AEB34_1 : short { None = 0 }
    public enum BankReminderMode_Dom_AFB160 : short { None = 0 }
    public enum BankReminderMode_Dom_AFB320VF : short { None = 0 }
    public enum BankReminderMode_Dom_CBI_PC : short { None = 0 }
    public enum BankReminderMode_Dom_ACH_PPD : short { None = 0 }
    public enum BankReminderMode_Dom_ACH_CCD : short { None = 0 }
    public enum BankReminderMode_Dom_ACH_CCDP : short { None = 0 }
    public enum BankReminderMode_Dom_ACH_CTX : short { None = 0 }
}
