/*
 * Lists the ways a reminder can be sent, as short values ten apart. RmdMode_None, at zero, is the
 * value of an unset field.
 */
namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
    /// <summary>
    /// Reminder Mode 
    /// </summary>
    public enum ReminderMode : short
    {
        RmdMode_None = 0,
        RmdMode_Phone = 10,
        RmdMode_Telex = 20,
        RmdMode_Cable = 30,
        RmdMode_SWIFT = 40,
        RmdMode_Fax = 50,
        RmdMode_Other = 60
    }
}
