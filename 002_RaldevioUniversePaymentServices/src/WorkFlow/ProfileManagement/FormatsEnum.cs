
/*
 * Format names take implicit values counting from 0 in declaration order, so AEB32 is 0 and RFT is
 * 30. Inserting or reordering members shifts every later number.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum FormatsEnum
    {
        AEB32,
        AFB160,
        CBI_IB,
        CBI_IR,
        PAYEXT912,
        PAYEXT96A,
        VIRCOM400,
        AEB19,
        CLIEOP3,
        ACH_CCD,
        ACH_CCDP,
        ACH_CTX,
        ACH_PPD,
        AEB34,
        AFB320VF,
        BACS,
        BGCS,
        CBI_PC,
        CIRI128,
        DTAUS,
        MT100,
        MT102,
        MT103,
        PAYMUL,
        PAYORD,
        PS2,
        AEB58,
        AFB320,
        DTAZV,
        MT101,
        RFT
    }
}
