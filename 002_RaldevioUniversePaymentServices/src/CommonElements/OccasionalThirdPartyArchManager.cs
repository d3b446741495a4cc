/*
 * Provides one shared manager for archived occasional third parties and a lookup of the archived
 * row for a given transaction number, transaction type and site. The lookup loads rows through the
 * base manager with an OccasionalThirdPartyArchFilter and reads the result back through the
 * accessor.
 */
using System;
using Raldevio.Universe.Kernel;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Core.Udf;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
	public class OccasionalThirdPartyArchManager : BaseEntityManagerWithDefAccessor<OccasionalThirdPartyArch, dsOccasionalThirdPartiesArch, int, OccasionalThirdPartyArchFilter>
	{
		/// <summary>
		/// The empty static constructor stops the C# compiler from marking Nested beforefieldinit.
		/// As a result, m_Inst is created on the first read of Instance, and only once per
		/// application domain.
		/// </summary>
		private class Nested
		{
			static Nested()
			{}
			
			internal static readonly OccasionalThirdPartyArchManager m_Inst = new OccasionalThirdPartyArchManager();
		}
		
		public static OccasionalThirdPartyArchManager Instance
		{
			get{ return Nested.m_Inst; }
		}
		
		/// <summary>
		/// Filters on the transaction number, type and site. Returns null when nothing matches,
		/// otherwise the accessor's current row.
		/// </summary>
		public OccasionalThirdPartyArch SearchByTrnNumber(string trnNumber, TransactionCategories trnType, short siteNumber)
		{
			OccasionalThirdPartyArchFilter filter = new OccasionalThirdPartyArchFilter ();
			// Here FieldExpression's == builds a condition object for AddExpression rather than
			// yielding a bool.
			filter.AddExpression(filter.TransactionNumber_Filter == trnNumber);
			filter.AddExpression(filter.TransactionType_Filter == trnType);
			filter.AddExpression(filter.SiteNumber_Filter == siteNumber);
			this.Load(filter);

			var acc = GetAccessorForAllInstances ();
			if (acc.Count <= 0)
				return null;
			return acc.Current;

		}
	}
}
