/*
 * Binds ReminderMode to EnumNumBaseConverter with Int16, adding no members.
 */
using System;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
	public class ReminderModePropertyConverter : EnumNumBaseConverter<ReminderMode, Int16>
	{
	}
}
