
/*
 * Protocol codes are numbered consecutively from NONE = 200 to X400 = 207.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum ProtocolsEnum
    {
        NONE = 200,
        ETEBAC3 = 201,
        ETEBAC5 = 202,
        KERMIT = 203,
        XMODEM = 204,
        FTAM = 205,
        FTAM_EU = 206,
        X400 = 207
    }
}
