/*
 * Repository for domestic transfers with int keys, built on a given DomesticTransferManager and
 * the shared BaseTransactionManager.Instance, with all behavior coming from the base class.
 */
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
	public class DomesticTransferRepository : BaseEntityReporitory<DomesticTransfer, DomesticTransferManager, DomesticTransferFilter, int, DomesticTransferManager.DomesticTransferAccessor>
	{
		public DomesticTransferRepository(DomesticTransferManager manager) : base(manager, BaseTransactionManager.Instance)
		{

		}
	}
}
