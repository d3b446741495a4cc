
/*
 * Implicit values make VCOM_EXT 0 and GLOBAL 1, the reverse of FormatProtocolSets.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    public enum ProtocolSetsEnum
    {
        VCOM_EXT,
        GLOBAL
    }
}
