
/*
 * Gives every format code an explicit, distinct number, declared out of numeric order. Each
 * PAI_FMT_TRE code is the PAI_FMT_DOM code of the same format plus 100 (PS2: 15 and 115), and each
 * PAI_FMT_GRP code is the PAI_FMT_INT code plus 100 (MT101: 1 and 101). AFB320VF differs, with DOM
 * at 827 and TRE at 727.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum VB6FormatsEnum
    {
        PRE_FMT_EFF_AEB32 = 308,
        PRE_FMT_EFF_CBI_IB = 309,
        PRE_FMT_EFF_CBI_IR = 310,
        /// <summary>
        /// The other PRE_FMT codes fall between 302 and 310; this one is at 700.
        /// </summary>
        PRE_FMT_EFF_AFB160 = 700,
        /// <summary>
        /// The COM codes 19 to 21 sit inside the range 1 to 25 used by the INT and DOM codes, with
        /// no number repeated.
        /// </summary>
        PAI_FMT_COM_PAYEXT912 = 20,
        PAI_FMT_COM_PAYEXT96A = 19,
        PAI_FMT_COM_VIRCOM400 = 21,
        PRE_FMT_DOM_AEB19 = 303,
        PRE_FMT_DOM_AFB160 = 302,
        PRE_FMT_DOM_CLIEOP3 = 304,
        PAI_FMT_DOM_ACH_CCD = 18,
        PAI_FMT_DOM_ACH_CCDP = 23,
        PAI_FMT_DOM_ACH_CTX = 25,
        PAI_FMT_DOM_ACH_PPD = 24,
        PAI_FMT_DOM_AEB34 = 16,
        PAI_FMT_DOM_AFB160 = 10,
        PAI_FMT_DOM_AFB320VF = 827,
        PAI_FMT_DOM_CBI_PC = 14,
        PAI_FMT_DOM_CIRI128 = 22,
        PAI_FMT_DOM_CLIEOP3 = 12,
        PAI_FMT_DOM_DTAUS = 11,
        PAI_FMT_DOM_MT100 = 5,
        PAI_FMT_DOM_MT102 = 6,
        PAI_FMT_DOM_PAYORD = 8,
        PAI_FMT_DOM_PS2 = 15,
        PAI_FMT_DOM_BACS = 17,
        PAI_FMT_DOM_BGCS = 13,
        PAI_FMT_DOM_MT103 = 7,
        PAI_FMT_DOM_PAYMUL = 9,
        PAI_FMT_TRE_AFB160 = 110,
        PAI_FMT_TRE_ACH_CCDP = 123,
        PAI_FMT_TRE_ACH_CCD = 118,
        PAI_FMT_TRE_ACH_PPD = 124,
        PAI_FMT_TRE_MT100 = 105,
        PAI_FMT_TRE_PS2 = 115,
        PAI_FMT_TRE_AEB34 = 116,
        PAI_FMT_TRE_MT102 = 106,
        PAI_FMT_TRE_DTAUS = 111,
        PAI_FMT_TRE_CLIEOP3 = 112,
        PAI_FMT_TRE_CIRI128 = 122,
        PAI_FMT_TRE_CBI_PC = 114,
        PAI_FMT_TRE_ACH_CTX = 125,
        PAI_FMT_TRE_AFB320VF = 727,
        PAI_FMT_TRE_PAYORD = 108,
        PRE_FMT_ANT_AEB58 = 305,
        PAI_FMT_INT_AFB320 = 3,
        PAI_FMT_INT_DTAZV = 4,
        PAI_FMT_INT_MT101 = 1,
        PAI_FMT_INT_PAYORD = 2,
        PAI_FMT_INT_RFT = 28,
        PAI_FMT_GRP_AFB320 = 103,
        PAI_FMT_GRP_DTAZV = 104,
        PAI_FMT_GRP_MT101 = 101,
        PAI_FMT_GRP_PAYORD = 102,
    }
}
