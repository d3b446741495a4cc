/*
 * Defines the key filter for international treasury templates. It builds a string field expression
 * on column MODEL_CODE of table INTRAGRP_MODEL once in the constructor and returns that same
 * expression as PK_Filter.
 */
#region Using Directives
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;

#endregion
namespace Raldevio.Universe.Payment.Services.WorkFlow
{
	public class InternationalTreasuryTemplateFilter : BaseFilter
	{
		public readonly FieldExpression TemplateCodeFilter;

		public InternationalTreasuryTemplateFilter()
		{
			TemplateCodeFilter = CreateTemplateCodeFilter("TemplateCodeFilter");
		}

		private FieldExpression CreateTemplateCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.String, "INTRAGRP_MODEL", "MODEL_CODE", exprName);
		}

		public override Expression PK_Filter
		{
			get { return TemplateCodeFilter; }
		}
	}

}
