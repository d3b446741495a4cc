using System;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// The deferred reload of the managers that a version change marks stale, run when their
    /// instance is read: under the manager's lock the pending flag is cleared before the load, so a
    /// change signalled during the reload stays pending and two readers reload once; a load that
    /// throws sets the flag again for the next read.
    /// </summary>
    internal static class VersionReload
    {
        internal static void IfNeeded(object reloadLock, ref bool isRefreshNeeded, Action load)
        {
            lock (reloadLock)
            {
                if (!isRefreshNeeded)
                    return;
                isRefreshNeeded = false;
                try
                {
                    load();
                }
                catch
                {
                    isRefreshNeeded = true;
                    throw;
                }
            }
        }
    }
}
