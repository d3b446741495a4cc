
/*
 * Gives every regime code an explicit, distinct number. For the PRE_RGM formats, the plain entry
 * is the base and OPT1 to OPT3 take the next three numbers (AEB19: 412, then 413 to 415). The COM
 * formats instead keep base codes 119 to 121 and put their variants at 122 and at 177 to 184.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum VB6RegimsEnum
    {
        PRE_RGM_EFF_AFB160OPT1 = 712,
        PRE_RGM_EFF_AFB160OPT2 = 713,
        PRE_RGM_EFF_AFB160OPT3 = 714,
        PRE_RGM_EFF_AFB160 = 711,
        /// <summary>
        /// PAYEXT912 has OPT2, OPT3 and CL variants but no OPT1.
        /// </summary>
        PAI_RGM_COM_PAYEXT912OPT2 = 183,
        PAI_RGM_COM_PAYEXT912OPT3 = 184,
        PAI_RGM_COM_PAYEXT912CL = 122,
        PAI_RGM_COM_PAYEXT912 = 120,
        PAI_RGM_COM_PAYEXT96AOPT1 = 177,
        PAI_RGM_COM_PAYEXT96AOPT2 = 178,
        PAI_RGM_COM_PAYEXT96AOPT3 = 179,
        PAI_RGM_COM_PAYEXT96A = 119,
        PAI_RGM_COM_VIRCOM400OPT1 = 180,
        PAI_RGM_COM_VIRCOM400OPT2 = 181,
        PAI_RGM_COM_VIRCOM400OPT3 = 182,
        PAI_RGM_COM_VIRCOM400 = 121,
        PRE_RGM_DOM_AEB19OPT1 = 413,
        PRE_RGM_DOM_AEB19OPT2 = 414,
        PRE_RGM_DOM_AEB19OPT3 = 415,
        PRE_RGM_DOM_AEB19 = 412,
        PRE_RGM_DOM_AFB160OPT1 = 409,
        PRE_RGM_DOM_AFB160OPT2 = 410,
        PRE_RGM_DOM_AFB160OPT3 = 411,
        PRE_RGM_DOM_AFB160 = 408,
        /// <summary>
        /// The ACH_CCD variants use 425 to 433 and 436 to 439, with OPT10 at 445 and no plain
        /// ACH_CCD entry.
        /// </summary>
        PAI_RGM_DOM_ACH_CCDBANK = 426,
        PAI_RGM_DOM_ACH_CCDBOA = 425,
        PAI_RGM_DOM_ACH_CCDCHASE = 427,
        PAI_RGM_DOM_ACH_CCDCITIBANK = 428,
        PAI_RGM_DOM_ACH_CCDCHICAGO = 429,
        PAI_RGM_DOM_ACH_CCDUNION = 430,
        PAI_RGM_DOM_ACH_CCDMELLON = 431,
        PAI_RGM_DOM_ACH_CCDNATIONS = 432,
        PAI_RGM_DOM_ACH_CCDNORWEST = 433,
        PAI_RGM_DOM_ACH_CCDOPT1 = 436,
        PAI_RGM_DOM_ACH_CCDOPT10 = 445,
        PAI_RGM_DOM_ACH_CCDOPT2 = 437,
        PAI_RGM_DOM_ACH_CCDOPT3 = 438,
        PAI_RGM_DOM_ACH_CCDOPT4 = 439,
        PAI_RGM_INT_SCTINT = 773,
        PAI_RGM_DOM_SCTDOM = 774
    }
}
