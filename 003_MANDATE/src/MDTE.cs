using System.Runtime.InteropServices;

namespace MANDATE
{
	/// <summary>
	/// COM class of the mandate batch: the host creates it by its ProgId, sets the BASE settings
	/// (Entity_Name, Dsn_Fi, Dsn_FiType, Install_Path) and calls ImplGetSignPdfBatch on it.
	/// </summary>
	[Guid("3BD41200-3775-4EDC-82D1-B37C0E655AF0")]
	[ClassInterface(ClassInterfaceType.AutoDispatch)]
	[ProgId("MANDATE.MDTE")]
	public class MDTE : ImplMDTE
	{
	}
}
