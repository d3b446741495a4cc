/*
 * Maps rows of the PAY_FORMATS table onto Format entities, builds query conditions over that table
 * and keeps one lazily created, loaded FormatManager for the process. FormatDBFields supplies the
 * column names used by the binding attributes and by FormatFilter, while FormatAttributes supplies
 * the names that the property setters pass to SetPropertyValue. FormatManager is reached through
 * Instanse, which goes through a nested holder. That holder loads the data once on first use and,
 * on later reads, reloads it under a lock when OnVersionChaged has raised the shared flag.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Core.ComponentManagement;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.VersionManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Core.DbInteraction.Filters;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
	/// <summary>
	/// Column names of PAY_FORMATS, read by the binding attributes on Format and by the
	/// FormatFilter expressions.
	/// </summary>
	public class FormatDBFields
	{
        public const string TableName                   = "PAY_FORMATS";
        public const string FormatID                    = "PAY_FORMATS_ID";
        public const string ModuleID                    = "MODULE_ID";
		/// <summary>
		/// The transaction category is stored in the TRANSACTION_TYPE column, so the constant name
		/// and the column name differ.
		/// </summary>
		public const string TransactionCategory         = "TRANSACTION_TYPE";
		public const string FormatCode                  = "FORMAT_CODE";
		public const string FormatName                  = "FORMAT_NAME";
		public const string ProtocolSet                 = "PROTOCOL_SET";
		public const string Description                 = "DESCRIPTION";
	}

	/// <summary>
	/// Names passed to SetPropertyValue by the Format setters; ModuleID holds "ModuleType", which
	/// matches the property name rather than the column constant with the same member name.
	/// </summary>
	public class FormatAttributes
	{
        public const string ModuleID                    = "ModuleType";
		public const string TransactionCategory         = "TransactionCategory";
		public const string FormatCode                  = "FormatCode";
		public const string FormatName                  = "FormatName";
		public const string ProtocolSet                 = "ProtocolSet";
		public const string Description                 = "Description";
	}

	/// <summary>
	/// Each property is bound to one PAY_FORMATS column, and each setter reports its change through
	/// SetPropertyValue with the matching FormatAttributes name; enum properties use
	/// ConvertableTableBinding, so their stored value passes through the named converter type.
	/// </summary>
	public class Format : BaseEntity
	{
        private RaldevioModule m_ModuleType;
		private TransactionCategories m_TransactionCategory;
		private int m_FormatCode;
		private string m_FormatName;
		private FormatProtocolSets m_ProtocolSet;
		private string m_Description;
		
        [ConvertableTableBinding(FormatDBFields.TableName,FormatDBFields.ModuleID,typeof(ModuleTypePropertyConverter))]
		public RaldevioModule ModuleType
		{
			get {return m_ModuleType;}
            set {
                    SetPropertyValue(FormatAttributes.ModuleID,ref m_ModuleType,value);
            }
		}
		
        [ConvertableTableBinding(FormatDBFields.TableName,FormatDBFields.TransactionCategory,typeof(TransactionCategoriesPropertyConverter))]
		public TransactionCategories TransactionCategory
		{
			get {return m_TransactionCategory;}
            set {
                    SetPropertyValue(FormatAttributes.TransactionCategory,ref m_TransactionCategory,value);
            }
		}
		
        [TableBinding(FormatDBFields.TableName,FormatDBFields.FormatCode)]
		public int FormatCode
		{
			get {return m_FormatCode;}
            set {
                    SetPropertyValue(FormatAttributes.FormatCode,ref m_FormatCode,value);
            }
		}
		
        [TableBinding(FormatDBFields.TableName,FormatDBFields.FormatName)]
		public string FormatName
		{
			get {return m_FormatName;}
            set {
                    SetPropertyValue(FormatAttributes.FormatName,ref m_FormatName,value);
            }
		}
		
        [ConvertableTableBinding(FormatDBFields.TableName,FormatDBFields.ProtocolSet,typeof(FormatProtocolSetsPropertyConverter))]
		public FormatProtocolSets ProtocolSet
		{
			get {return m_ProtocolSet;}
            set {
                    SetPropertyValue(FormatAttributes.ProtocolSet,ref m_ProtocolSet,value);
            }
		}
		
        [TableBinding(FormatDBFields.TableName,FormatDBFields.Description)]
		public string Description
		{
			get {return m_Description;}
            set {
                    SetPropertyValue(FormatAttributes.Description,ref m_Description,value);
            }
		}
		
	}
	
	/// <summary>
	/// Holds two named conditions, on the format ID and on the transaction category, both typed
	/// Integer; the New… methods build further, separate expressions over the same columns.
	/// </summary>
	public class FormatFilter : BaseFilter
	{
		public readonly FieldExpression FormatIDFilter;
		public readonly FieldExpression FormatTransactionCategoryFilter;
		
		public FormatFilter()
		{
			FormatIDFilter = NewFormatIDFilter("FormatIDFilter");
			FormatTransactionCategoryFilter = NewFormatTransactionCategoryFilter("FormatTransactionCategoryFilter");
    	}

        /// <summary>
		/// Returns a first field that is uniq key
		/// </summary>
		public override Expression PK_Filter
		{
			// Key lookups go through FormatIDFilter, which is built on the PAY_FORMATS_ID column.
			get { return FormatIDFilter;}
		}
		
		public FieldExpression NewFormatIDFilter(string exprName)
		{
            return CreateFieldExpression
            (
                                    TypeDescriptor.Integer, 
                                    FormatDBFields.TableName,
                                    FormatDBFields.FormatID,
                                    exprName);
        }

        public FieldExpression NewOptionsIDFilter()
        {
            return this.NewFormatIDFilter(string.Empty);
        }

        public FieldExpression NewFormatTransactionCategoryFilter(string exprname)
        {
	        return  CreateFieldExpression
	        (
	                                TypeDescriptor.Integer, 
	                                FormatDBFields.TableName,
	                                FormatDBFields.TransactionCategory,
	                                exprname);
        }
        
        public FieldExpression NewFormatTransactionCategoryFilter()
        {
            return this.NewFormatTransactionCategoryFilter(string.Empty );;
        }
        
	
	}

    /// <summary>
    /// Entities are keyed by int and searched with FormatFilter; the protected constructor means
    /// code outside subclasses can only get the manager through Instanse.
    /// </summary>
    public class FormatManager : BaseEntityManagerWithDefAccessor<Format, dsFormat, int, FormatFilter> , IVersionChangeNotification
    {
        protected FormatManager()
        {}

        /// <summary>
        /// The explicit static constructor keeps the holder's type initializer from running early,
        /// so the manager is built and loaded only when Instanse is first read.
        /// </summary>
        private class Nested
        {
            private static readonly FormatManager m_Instance = new FormatManager();

            private static readonly object m_reloadLock = new object();

            /// <summary>
            /// Runs after the m_Instance field initializer, so Load acts on an already constructed
            /// manager; if Load throws, the type initializer fails and every later read of the
            /// holder raises TypeInitializationException.
            /// </summary>
            static Nested()
            {
                m_Instance.Load();
            }

            internal static FormatManager Insatnce
            {
                get 
                {
                    // VersionReload.IfNeeded gets the lock object, the shared flag by reference
                    // and Load as the reload step, so a version change flagged since the last read
                    // is applied before the instance is returned.
                    VersionReload.IfNeeded(m_reloadLock, ref isRefreshNeeded, m_Instance.Load);

                    return m_Instance;
                }
            }
        }

        /// <summary>
        /// Set by OnVersionChaged and cleared when a reload starts, so several notifications before
        /// the next access cause a single reload.
        /// </summary>
        private static bool isRefreshNeeded = false;

        public static FormatManager Instanse
        {
            get
            {
                return Nested.Insatnce;
            }
        }

        /// <summary>
        /// Only raises the flag; the reload waits for the next read of Instanse.
        /// </summary>
        public void OnVersionChaged()
        {
            isRefreshNeeded = true;
        }
    	
	}

}
