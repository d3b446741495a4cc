/*
 * Binds the generic entity manager base to InternationalTreasuryTemplate entities, the
 * dsInternationalTreasuryTemplates dataset, string keys and InternationalTreasuryTemplateFilter.
 * The class body is empty, so all behaviour is inherited, and key lookups go through the filter's
 * template code expression.
 */
#region Using Directives

using System.Data.SqlTypes;
using Raldevio.Universe.Core.Security;
using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
using Raldevio.Universe.Setup.Services;

#endregion

namespace Raldevio.Universe.Payment.Services.WorkFlow
{
	public class InternationalTreasuryTemplateManager 
		: BaseEntityManagerUdf<InternationalTreasuryTemplate, dsInternationalTreasuryTemplates, string, InternationalTreasuryTemplateFilter, InternationalTreasuryTemplateManager.InternationalTreasuryTemplateAccessor>
	{
		/// <summary>
		/// Empty nested accessor. It exists so the manager base's last type argument can name a
		/// concrete accessor type, and it adds nothing to the read-only base accessor.
		/// </summary>
		public class InternationalTreasuryTemplateAccessor : BaseEntityManagerReadOnly<InternationalTreasuryTemplate, dsInternationalTreasuryTemplates, string, InternationalTreasuryTemplateFilter, InternationalTreasuryTemplateAccessor>.Accessor
		{   
		}
    }
}
