/*
 * Maps rows of PAY_SUFFIXES to CompanySuffix entities keyed by an integer SuffixID, each pairing a
 * suffix string with a company code, and serves them from one shared, version-refreshed manager.
 * Property setters route their values through SetPropertyValue or SetToUpperPropertyValue under
 * names from CompanySuffixAttributes. Validation is handed to a CompanySuffixValidator created on
 * first use. CompanySuffixFilter exposes field expressions for the ID, company and suffix, and the
 * manager combines the company and suffix expressions to look up entries with SearchLoaded. As in
 * the other cached managers, a version change only sets a flag, which the next read of Instance
 * passes to VersionReload.IfNeeded.
 */
using System;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Core.Technical.EntryPoints.Attributes;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements.Validators;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using Raldevio.Universe.Setup.Services.VersionManagement;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
	/// CompanySuffixDBFields
	/// </summary>
	[ClassHasEntryPoint()]
	public class CompanySuffixDBFields
	{
		/// <summary>
		/// CompanySuffixFilter builds its expressions from these column names, while the
		/// TableBinding attributes below repeat them as literals, so a rename must change both.
		/// </summary>
		public const string TableName = "PAY_SUFFIXES";

		public const string SuffixID = "SUFFIX_ID";
		public const string CompanyCode = "CMP_CODE";
		public const string Suffix = "SUFFIX";
		public const string Description = "DESCRIPTION";

		public const int SuffixLen = 3;
		public const int DescLen	 = 70;
	}

    /// <summary>
    /// CompanySuffixAttributes
    /// </summary>
    [ClassHasEntryPoint()]
    public class CompanySuffixAttributes
    {
        /// <summary>
        /// Each value equals the name of the property whose setter passes it, so renaming a
        /// property means changing the matching constant as well.
        /// </summary>
        public const string SuffixID			= "SuffixID";
		public const string CompanyCode			= "CompanyCode";
		public const string Suffix				= "Suffix";
		public const string Description			= "Description";
    }

    /// <summary>
    /// CompanySuffix
    /// </summary>
    [ClassHasEntryPoint(), Serializable()]
    public class CompanySuffix : BaseBaseEntity
    {
        #region Members

        int m_SuffixID;
		string m_CompanyCode;
		string m_Suffix;
		string m_Description;

        /// <summary>
        /// Left null until the Validator getter first runs, after which that same validator is
        /// reused for this entity.
        /// </summary>
        CompanySuffixValidator m_Validator;

        // Resource strings
        protected string srCompanyCode           = SR.Company;
        protected string srSuffix                = SR.Suffix;
        protected string srDescription                		 = SR.Description;

		#endregion

		#region Properties

		[TableBinding("PAY_SUFFIXES", "SUFFIX_ID")]
		public int SuffixID
		{
			get { return m_SuffixID; }
			set { this.SetPropertyValue<int>(CompanySuffixAttributes.SuffixID, ref m_SuffixID, value); }
		}

		[TableBinding("PAY_SUFFIXES", "CMP_CODE")]
		[PropertyValidationAttribute(true, ValidationTypeID.NotEmpty)]
		public string CompanyCode
		{
			get { return m_CompanyCode; }
			// Unlike the other properties, CompanyCode goes through SetToUpperPropertyValue, and
			// it is marked NotEmpty for validation, as Suffix is.
			set { this.SetToUpperPropertyValue(CompanySuffixAttributes.CompanyCode, ref m_CompanyCode, value); }
		}

		[TableBinding("PAY_SUFFIXES", "SUFFIX")]
		[PropertyValidationAttribute(true, ValidationTypeID.NotEmpty)]
		public string Suffix
		{
			get { return m_Suffix; }
			set { this.SetPropertyValue<string>(CompanySuffixAttributes.Suffix, ref m_Suffix, value); }
		}

		[TableBinding("PAY_SUFFIXES", "DESCRIPTION")]
		public string Description
		{
			get { return m_Description; }
			set { this.SetPropertyValue<string>(CompanySuffixAttributes.Description, ref m_Description, value); }
		}

        /// <summary>
        /// Lazy creation without a lock: two threads reading this at the same moment on one entity
        /// could each build a validator, but only the last one stored is kept.
        /// </summary>
        public override IBaseValidator Validator
        {
            get
            {
                if ( m_Validator == null )
                {
                    m_Validator = new CompanySuffixValidator();
                }
                return m_Validator;
            }
        }
        
        #endregion
    }

	/// <summary>
	/// CompanySuffixFilter
	/// </summary>
	[ClassHasEntryPoint()]
	public class CompanySuffixFilter : BaseFilter
	{
		/// <summary>
		/// These fields are public so callers can write comparisons such as filter.CompanyFilter ==
		/// code and add the result with AddExpression, as the manager does.
		/// </summary>
		public FieldExpression CompanySuffixIDFilter;
		public FieldExpression CompanyFilter;
		public FieldExpression SuffixFilter;

		public CompanySuffixFilter()
		{
			CompanySuffixIDFilter = NewCompanySuffixIDFilter("CompanySuffixIDFilter");
		    CompanyFilter = NewCompanyFilter("CompanyFilter");
            SuffixFilter = NewSuffixFilter("SuffixFilter");
		}

        /// <summary>
        /// PK_Filter
        /// </summary>
		public override Expression PK_Filter
		{
			// The key is the integer suffix ID, which matches the manager's int key type argument;
			// company and suffix are only secondary filters.
			get { return CompanySuffixIDFilter; }
		}

        /// <summary>
        /// NewCompanySuffixIDFilter
        /// </summary>
		private FieldExpression NewCompanySuffixIDFilter(string exprName)
        {
			return CreateFieldExpression(TypeDescriptor.Integer, CompanySuffixDBFields.TableName, CompanySuffixDBFields.SuffixID, exprName);
		}

		/// <summary>
		/// NewCompanyFilter
		/// </summary>
		private FieldExpression NewCompanyFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.String, CompanySuffixDBFields.TableName, CompanySuffixDBFields.CompanyCode, exprName);
		}

        /// <summary>
        /// NewSuffixFilter
        /// </summary>
		private FieldExpression NewSuffixFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, CompanySuffixDBFields.TableName, CompanySuffixDBFields.Suffix, exprName);
		}
    }

    /// <summary>
    /// CompanySuffixManager
    /// </summary>
    [ClassHasEntryPoint()]
    public class CompanySuffixManager : BaseEntityManagerWithDefAccessor<CompanySuffix, dsCompanySuffixes, int, CompanySuffixFilter>, IVersionChangeNotification
    {
        /// <summary>
        /// Set by OnVersionChaged; the next access to Instance clears it and reloads the cached
        /// suffixes.
        /// </summary>
        private static bool isRefreshNeeded;

        #region Constructors
        public static CompanySuffixManager Instance
        {
            get
            {
                return Nested.Instance;
            }
        }


        /// <summary>
        /// The constructor is protected, so code outside this class and its subclasses obtains the
        /// manager through Instance.
        /// </summary>
        protected CompanySuffixManager()
            : base()
        {
        }

        class Nested
        {
            static readonly CompanySuffixManager m_Inst;

            private static readonly object m_reloadLock = new object();

            /// <summary>
            /// The language runs this static constructor once, on first use of Nested, so the
            /// single instance is built, loaded and registered once.
            /// </summary>
            static Nested()
            {
                m_Inst = new CompanySuffixManager();
                m_Inst.Load();

                VersionManager.Instance.RegisterForVersionChangeNotification(SupportedVersions.CompanySuffixesVersion, m_Inst, true, false);
            }

            public static CompanySuffixManager Instance
            {
                get
                {
                    // The flag is passed by ref so IfNeeded can read and change the manager's own
                    // static field rather than a copy.
                    VersionReload.IfNeeded(m_reloadLock, ref CompanySuffixManager.isRefreshNeeded, m_Inst.Load);

                    return m_Inst;
                }
            }
        }
        #endregion

        #region Methods

        #region Get Methods

        /// <summary>
        /// Returns null when either code is null or empty; otherwise it returns the accessor that
        /// SearchLoaded gives for a filter carrying both the company and the suffix expression.
        /// </summary>
        protected CompanySuffixManager.AnAccessor GetCompanySuffixesByCompanySuffixCodes(string companyCode, string suffCode)
        {
            if (string.IsNullOrEmpty(companyCode) || string.IsNullOrEmpty(suffCode))
            {
                return null;
            }

            CompanySuffixFilter filter = new CompanySuffixFilter();

            filter.AddExpression(filter.CompanyFilter == companyCode);
            filter.AddExpression(filter.SuffixFilter == suffCode);

            //Get selected by Filter collection
            return SearchLoaded(filter);
        }

        /// <summary>
        /// A null accessor, from an empty code, becomes a null result; otherwise the accessor's
        /// Current entry is returned.
        /// </summary>
        public CompanySuffix GetCompanySuffixByCompanySuffixCodes(string companyCode, string suffCode)
        {
            CompanySuffixManager.AnAccessor acc = GetCompanySuffixesByCompanySuffixCodes(companyCode, suffCode);
            if (acc == null)
            {
                return null;
            }
            return acc.Current;
        }

        /// <summary>
        /// Checks whether company suffix is unique or not.
        /// Returns true if another existing record in the same company already has the same suffix
        /// </summary>
         public bool IsSuffixAlreadyExists(int suffixID, string companyCode, string suffCode)
         {
             CompanySuffixManager.AnAccessor acc = GetCompanySuffixesByCompanySuffixCodes(companyCode, suffCode);
             if (acc != null && acc.Count > 0)
             {
                 // The accessor is read from Current before MoveNext, so the first match is
                 // checked too; for example, with suffixID 5 and matches holding IDs 5 and 7, the
                 // entry with ID 5 is skipped and the one with ID 7 returns true, while a lone
                 // match with ID 5 returns false, so a record never counts as its own duplicate.
                 do
                 {
                     if (acc.Current.SuffixID != suffixID)
                         return true;
                 }
                 while (acc.MoveNext());
                 return false;
             }

             // Also reached when either code is empty, because the lookup then returns null.
             return false;
         }

         public bool IsSuffixesForCompanyExist(string companyCode)
         {
             // An empty company code returns false without searching.
             if (string.IsNullOrEmpty(companyCode))
             {
                 return false;
             }

             CompanySuffixFilter filter = new CompanySuffixFilter();

             filter.AddExpression(filter.CompanyFilter == companyCode);

             //Get selected by Filter collection
             return (SearchLoaded(filter).Count > 0);
         }
        #endregion
        #endregion

        #region IVersionChangeNotification Members

        /// <summary>
        /// Reloading is deferred to the next read of Instance, so the notifying caller never runs
        /// Load itself.
        /// </summary>
        public void OnVersionChaged()
        {
            isRefreshNeeded = true;
        }

        #endregion
    }
}
