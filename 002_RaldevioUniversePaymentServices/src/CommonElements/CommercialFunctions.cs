/*
 * Maps rows of the TRADING_FUNCTIONS table to CommercialFunction entities keyed by the
 * TRADING_CODE string, and serves them from one shared, cached manager. CommercialFunctionFilter
 * supplies the key expression the manager base uses to find an entity by its code. The manager is
 * built and loaded once, the first time its Nested holder is touched, and then registers for
 * version-change notifications. OnVersionChaged only raises a flag, and each later read of
 * Instance passes that flag, a lock and Load to VersionReload.IfNeeded before returning the shared
 * instance.
 */
using System;
using Raldevio.Universe.Core.DbInteraction;
using Raldevio.Universe.Core.Technical.EntryPoints.Attributes;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Setup.Services.VersionManagement;


namespace Raldevio.Universe.Payment.Services.CommonElements
{
	/// <summary>
	/// The filter builds its expression from these column names, while the TableBinding attributes
	/// on CommercialFunction repeat them as literals, so renaming a column means changing both
	/// places.
	/// </summary>
	internal class CommercialFunctionDBFields
	{
		internal const string TableName = "TRADING_FUNCTIONS";

		internal const string CommercialFunctionCode = "TRADING_CODE";
		internal const string Description = "DESCRIPTION";
		internal const string EdifactCode = "EDIFACT_CODE";
	}

	/// <summary>
	/// CommercialFunction
	/// </summary>
	[ClassHasEntryPoint(), Serializable()]
	[TableBindingAttribute("TRADING_FUNCTIONS", "TRADING_CODE")]
	public class CommercialFunction: BaseEntity
	{
		#region Members

		string m_CommercialFunctionCode;
		string m_Description;
		string m_EdifactCode;

		#endregion

		#region Properties

		/// <summary>
		/// These setters assign the fields directly, unlike CompanySuffix, whose setters go through
		/// SetPropertyValue.
		/// </summary>
		[TableBinding("TRADING_FUNCTIONS", "TRADING_CODE")]
		public string CommercialFunctionCode
		{
			get { return m_CommercialFunctionCode; }
			set { m_CommercialFunctionCode = value; }
		}

		[TableBinding("TRADING_FUNCTIONS", "DESCRIPTION")]
		public string Description
		{
			get { return m_Description; }
			set { m_Description = value; }
		}

		[TableBinding("TRADING_FUNCTIONS", "EDIFACT_CODE")]
		public string EdifactCode
		{
			get { return m_EdifactCode; }
			set { m_EdifactCode = value; }
		}

		#endregion
	}

	/// <summary>
	/// CommercialFunctionFilter
	/// </summary>
	[ClassHasEntryPoint()]
	public class CommercialFunctionFilter : BaseFilter
	{
		/// <summary>
		/// Set once in the constructor, this is the filter's only expression and also serves as its
		/// primary-key filter.
		/// </summary>
		readonly FieldExpression CommercialFunctionCodeFilter;

		public CommercialFunctionFilter()
		{
			CommercialFunctionCodeFilter = NewCommercialFunctionCodeFilter("CommercialFunctionCodeFilter");
		}

		private FieldExpression NewCommercialFunctionCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.String, CommercialFunctionDBFields.TableName, CommercialFunctionDBFields.CommercialFunctionCode, exprName);
		}

		/// <summary>
		/// The key compares the string trading code, which matches the manager's string key type
		/// argument.
		/// </summary>
		public override Expression PK_Filter
		{
			get { return CommercialFunctionCodeFilter; }
		}
	}

	/// <summary>
	/// CommercialFunctionManager
	/// </summary>
	[ClassHasEntryPoint()]
	public class CommercialFunctionManager: BaseEntityManagerWithDefAccessor<CommercialFunction, dsCommercialFunction, string, CommercialFunctionFilter>, IVersionChangeNotification
	{
		/// <summary>
		/// Set by OnVersionChaged and cleared when the next reload starts; it is static so the nested
		/// holder can read it without an instance.
		/// </summary>
		internal static bool isRefreshNeeded = false;

		/// <summary>
		/// The constructor is private, so the only instance is the one Nested creates.
		/// </summary>
		private CommercialFunctionManager()
		{
		}

		public static CommercialFunctionManager Instance
		{
			get
			{
				return Nested.Instance;
			}
		}

		static class Nested
		{
			//static Nested for static construтor
			static readonly CommercialFunctionManager instance;

			private static readonly object m_reloadLock = new object();

			/// <summary>
			/// The language runs this static constructor once, on first use of Nested, so loading
			/// and registration happen a single time even when threads race to read Instance.
			/// </summary>
			static Nested()
			{
				instance = new CommercialFunctionManager();
				instance.Load();

				VersionManager.Instance.RegisterForVersionChangeNotification(SupportedVersions.CommercialFunctionsVersion, instance, true, false);
			}

			internal static CommercialFunctionManager Instance
			{
				get
				{
					VersionReload.IfNeeded(m_reloadLock, ref isRefreshNeeded, instance.Load);

					return instance;
				}
			}
		}

		/// <summary>
		/// Reloading is deferred to the next read of Instance, so the notifying caller never runs
		/// Load itself.
		/// </summary>
		public void OnVersionChaged()
		{
			isRefreshNeeded = true;
		}
	}
}
