/*
 * Looks up the transfer profile that best matches a company or third-party payment, searching the
 * data loaded into a singleton manager and reloading it after a version change.
 * PaymentProfileFilter wraps TRANSFER_PROFILE columns as typed field expressions and hands them
 * out in fixed orders. The parameter classes produce value lists in those same orders, so the
 * lookup pairs field and value by position. The lookup first searches with every supplied value,
 * then masks fields one at a time, starting from the front of the list, until a search returns a
 * profile. A version notification only raises a static flag, and the reload happens on the next
 * Instance read.
 */
using System.Collections.Generic;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement.DataSets;
using Raldevio.Universe.Setup.Services.VersionManagement;
using Raldevio.Universe.Payment.Services.CommonElements;

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    /// <summary>
    /// Search filter over the TRANSFER_PROFILE table, with one typed field expression per column
    /// used for profile matching, format counting and the primary key.
    /// </summary>
    public class PaymentProfileFilter: BaseFilter
    {
        #region Filters

        /// <summary>
        /// Each field is built once in the constructor. The lookup sets NullMasked on these same
        /// objects, so one filter instance should serve a single lookup only.
        /// </summary>
        public readonly FieldExpression ProfileIDFilter;
        public readonly FieldExpression TransactionCodeFilter;       
        public readonly FieldExpression CountryCodeFilter;
        public readonly FieldExpression BranchCodeFilter;
        /// <summary>
        /// CMP_CODE
        /// </summary>
        public readonly FieldExpression PayerCodeFilter;
        public readonly FieldExpression PayerAccCodeFilter;
        public readonly FieldExpression PayerAccIDMainFilter;
        public readonly FieldExpression CmpPayeeAccCodeFilter;
        public readonly FieldExpression CmpPayeeAccIDMainFilter;
        public readonly FieldExpression CmpBeneficiaryCodeFilter;
        public readonly FieldExpression ThpPayeeCodeFilter;
        public readonly FieldExpression ThpBeneficiaryCodeFilter;
        public readonly FieldExpression ThpPayeeCurrencyCodeFilter;
        public readonly FieldExpression ThpPayeeAccIDMainFilter;
        public readonly FieldExpression FormatTypeFilter;
        public readonly FieldExpression SubFormatTypeFilter;

        #endregion

        /// <summary>
        /// Each field is created with its own member name as the expression name. The parameterless
        /// New* overloads pass an empty name instead.
        /// </summary>
        public PaymentProfileFilter()
		{
			ProfileIDFilter             = NewProfileIDFilter("ProfileIDFilter");
			TransactionCodeFilter       = NewTransactionCodeFilter("TransactionCodeFilter");
			CountryCodeFilter           = NewCountryCodeFilter("CountryCodeFilter");
			BranchCodeFilter            = NewBranchCodeFilter("BranchCodeFilter");
			PayerCodeFilter             = NewPayerCodeFilter("PayerCodeFilter");
			PayerAccCodeFilter          = NewPayerAccCodeFilter("PayerAccCodeFilter");
			PayerAccIDMainFilter        = NewPayerAccIDMainFilter("PayerAccIDMainFilter");
			CmpPayeeAccCodeFilter       = NewCmpPayeeAccCodeFilter("CmpPayeeAccCodeFilter");
			CmpPayeeAccIDMainFilter     = NewCmpPayeeAccIDMainFilter("CmpPayeeAccIDMainFilter");
			CmpBeneficiaryCodeFilter    = NewCmpBeneficiaryCodeFilter("CmpBeneficiaryCodeFilter");
			ThpPayeeCodeFilter          = NewThpPayeeCodeFilter("ThpPayeeCodeFilter");
			ThpBeneficiaryCodeFilter    = NewThpBeneficiaryCodeFilter("ThpBeneficiaryCodeFilter");
			ThpPayeeCurrencyCodeFilter  = NewThpPayeeCurrencyCodeFilter("ThpPayeeCurrencyCodeFilter");
			ThpPayeeAccIDMainFilter     = NewThpPayeeAccIDMainFilter("ThpPayeeAccIDMainFilter");
            FormatTypeFilter            = NewFormatTypeFilter("FormatTypeFilter");
            SubFormatTypeFilter         = NewSubFormatTypeFilter("SubFormatTypeFilter");
		}
        /// <summary>
        /// TRANSFER_PROFILE_ID identifies a profile, so the profile ID field serves as the key
        /// expression.
        /// </summary>
        public override Expression PK_Filter
        {
            get { return ProfileIDFilter; }
        }

        /// <summary>
        /// Returns the company-side fields from the most specific (company beneficiary) to the most
        /// general (transaction code). The lookup relaxes fields in this order, and
        /// CompanyProfileParams.GetCmpParamList must list its values in the same nine positions.
        /// </summary>
        public List<FieldExpression> GetCompanySearchConditionsList()
        {
            List<FieldExpression> result = new List<FieldExpression>();
            result.Add(CmpBeneficiaryCodeFilter);
            result.Add(CmpPayeeAccIDMainFilter);
            result.Add(CmpPayeeAccCodeFilter);
            result.Add(PayerAccIDMainFilter);
            result.Add(PayerAccCodeFilter);
            result.Add(PayerCodeFilter);
            result.Add(BranchCodeFilter);
            result.Add(CountryCodeFilter);
            result.Add(TransactionCodeFilter);
            return result;
        }

        /// <summary>
        /// Holds the column names of the same nine fields in the same order as
        /// GetCompanySearchConditionsList, so position i names the column of condition i.
        /// </summary>
        public string[] GetCompanyFieldsList()
        {
            string[] result = new string[9];
            result[0] = CmpBeneficiaryCodeFilter.FieldName;
            result[1] = CmpPayeeAccIDMainFilter.FieldName;
            result[2] = CmpPayeeAccCodeFilter.FieldName;
            result[3] = PayerAccIDMainFilter.FieldName;
            result[4] = PayerAccCodeFilter.FieldName;
            result[5] = PayerCodeFilter.FieldName;
            result[6] = BranchCodeFilter.FieldName;
            result[7] = CountryCodeFilter.FieldName;
            result[8] = TransactionCodeFilter.FieldName;
            return result;
        }

        /// <summary>
        /// Third-party counterpart of the company list: four third-party fields come first, then
        /// the six shared payer and routing fields. ThpProfileParams.GetThpParamList must match
        /// these ten positions exactly.
        /// </summary>
        public List<FieldExpression> GetThirdPartySearchConditionsList()
        {
            List<FieldExpression> result = new List<FieldExpression>();
            result.Add(ThpPayeeAccIDMainFilter);
            result.Add(ThpPayeeCurrencyCodeFilter);
            result.Add(ThpBeneficiaryCodeFilter);
            result.Add(ThpPayeeCodeFilter);
            result.Add(PayerAccIDMainFilter);
            result.Add(PayerAccCodeFilter);
            result.Add(PayerCodeFilter);
            result.Add(BranchCodeFilter);
            result.Add(CountryCodeFilter);
            result.Add(TransactionCodeFilter);
            return result;
        }

        /// <summary>
        /// Holds the column names in the same ten-entry order as GetThirdPartySearchConditionsList.
        /// </summary>
        public string[] GetThirdPartyFieldsList()
        {
            string[] result = new string[10];
            result[0] = ThpPayeeAccIDMainFilter.FieldName;
            result[1] = ThpPayeeCurrencyCodeFilter.FieldName;
            result[2] = ThpBeneficiaryCodeFilter.FieldName;
            result[3] = ThpPayeeCodeFilter.FieldName;
            result[4] = PayerAccIDMainFilter.FieldName;
            result[5] = PayerAccCodeFilter.FieldName;
            result[6] = PayerCodeFilter.FieldName;
            result[7] = BranchCodeFilter.FieldName;
            result[8] = CountryCodeFilter.FieldName;
            result[9] = TransactionCodeFilter.FieldName;
            return result;
        }
          
		
		// New Filters
       
        public FieldExpression NewProfileIDFilter(string exprName)
		{
			// Profile ID and the ACC_BAN_ID, CASH_ACC_BAN_ID, THP_BAN_ID, FORMAT_TYPE and
			// ADDITIONAL_FORMAT columns are Integer. The code columns are NVarChar.
			return CreateFieldExpression(TypeDescriptor.Integer,"TRANSFER_PROFILE","TRANSFER_PROFILE_ID", exprName);
		}
		
		public FieldExpression NewProfileIDFilter()
		{
			return NewProfileIDFilter( string.Empty);
		}

        public FieldExpression NewTransactionCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "TRANSACTION_CODE", exprName);
		}
		
		public FieldExpression NewTransactionCodeFilter()
		{
			return NewTransactionCodeFilter( string.Empty);
		}
		
		public FieldExpression NewCountryCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "COUNTRY_CODE", exprName);
		}
		
		public FieldExpression NewCountryCodeFilter()
		{
			return NewCountryCodeFilter( string.Empty);
		}
		
		public FieldExpression NewBranchCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "BRANCH_CODE", exprName);
		}
		
		public FieldExpression NewBranchCodeFilter()
		{
			return NewBranchCodeFilter( string.Empty);
		}

        /// <summary>
        /// CMP_CODE
        /// </summary>
        public FieldExpression NewPayerCodeFilter(string exprName)
		{
			// The payer code is stored in the CMP_CODE column, so the payer on both the company
			// and the third-party side is matched against that column.
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE","CMP_CODE", exprName);
		}
		
		public FieldExpression NewPayerCodeFilter()
		{
			return NewPayerCodeFilter( string.Empty);
		}
		
		public FieldExpression NewPayerAccCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "ACC_CODE", exprName);
		}
		
		public FieldExpression NewPayerAccCodeFilter()
		{
			return NewPayerAccCodeFilter( string.Empty);
		}

		public FieldExpression NewPayerAccIDMainFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.Integer,"TRANSFER_PROFILE", "ACC_BAN_ID", exprName);
		}
		
		public FieldExpression NewPayerAccIDMainFilter()
		{
			return NewPayerAccIDMainFilter( string.Empty);
		}

		public FieldExpression NewCmpPayeeAccCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "CASH_ACC", exprName);
		}
		
		public FieldExpression NewCmpPayeeAccCodeFilter()
		{
			return NewCmpPayeeAccCodeFilter( string.Empty);
		}
		
		public FieldExpression NewCmpPayeeAccIDMainFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.Integer,"TRANSFER_PROFILE", "CASH_ACC_BAN_ID", exprName);
		}
		
		public FieldExpression NewCmpPayeeAccIDMainFilter()
		{
			return NewCmpPayeeAccIDMainFilter( string.Empty);
		}

		public FieldExpression NewCmpBeneficiaryCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "BEN_CASH_CMP", exprName);
		}
		
		public FieldExpression NewCmpBeneficiaryCodeFilter()
		{
			return NewCmpBeneficiaryCodeFilter( string.Empty);
		}
		
		public FieldExpression NewThpPayeeCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "CLIENT_CODE", exprName);
		}
		
		public FieldExpression NewThpPayeeCodeFilter()
		{
			return NewThpPayeeCodeFilter( string.Empty);
		}
		
		public FieldExpression NewThpBeneficiaryCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "BENEFICIARY_CLIENT", exprName);
		}
		
		public FieldExpression NewThpBeneficiaryCodeFilter()
		{
			return NewThpBeneficiaryCodeFilter( string.Empty);
		}
		
		public FieldExpression NewThpPayeeCurrencyCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar,"TRANSFER_PROFILE", "CLIENT_BANK_CUR", exprName);
		}
		
		public FieldExpression NewThpPayeeCurrencyCodeFilter()
		{
			return NewThpPayeeCurrencyCodeFilter( string.Empty);
		}
		
		public FieldExpression NewThpPayeeAccIDMainFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.Integer,"TRANSFER_PROFILE", "THP_BAN_ID", exprName);
		}
		
		public FieldExpression NewThpPayeeAccIDMainFilter()
		{
			return NewThpPayeeAccIDMainFilter( string.Empty);
		}

        public FieldExpression NewFormatTypeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "TRANSFER_PROFILE", "FORMAT_TYPE", exprName);
        }

        public FieldExpression NewFormatTypeFilter()
        {
            return NewFormatTypeFilter(string.Empty);
        }

        public FieldExpression NewSubFormatTypeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "TRANSFER_PROFILE", "ADDITIONAL_FORMAT", exprName);
        }
        
        public FieldExpression NewSubFormatTypeFilter()
        {
            return NewSubFormatTypeFilter(string.Empty);
        }
    }

    /// <summary>
    /// Keeps the loaded transfer profiles as one process-wide instance and answers profile and
    /// format queries against them through SearchLoaded.
    /// </summary>
    public class PaymentProfileManager : BaseEntityManagerWithDefAccessor<PaymentProfile, dsPaymentProfile, int, PaymentProfileFilter>,
            IVersionChangeNotification
    {
        /// <summary>
        /// The static constructor runs on first access to Nested, which happens on the first read
        /// of Instance. That gives a lazily created instance that is loaded and registered for
        /// PaymentProfiles version changes before any caller uses it.
        /// </summary>
        private class Nested
        { 
            private static readonly PaymentProfileManager m_Inst;

            private static readonly object m_reloadLock = new object();

            static Nested()
            {
                // Load must finish before registration, so a notification can never target an
                // instance that has not loaded yet.
                m_Inst = new PaymentProfileManager();
                m_Inst.Load();
                VersionManager.Instance.RegisterForVersionChangeNotification(SupportedVersions.PaymentProfiles, m_Inst, false, false);
            }

            internal static PaymentProfileManager instance
            {
                get
                {
                    // The reload is deferred to the next read instead of running inside the
                    // notification. The check and the reset run under a lock, so two concurrent
                    // reads reload once.
                    VersionReload.IfNeeded(m_reloadLock, ref isRefreshNeeded, m_Inst.ReLoad);
                    return m_Inst;
                }
            }
        }

        /// <summary>
        /// Private, so the only instance is the one Nested creates.
        /// </summary>
        private PaymentProfileManager()
        {
        }
        
        /// <summary>
        /// Set by OnVersionChaged and cleared when ReLoad starts in Nested.instance.
        /// </summary>
        static bool isRefreshNeeded = false;

        /// <summary>
        /// Every read goes through Nested.instance, which runs a pending reload first.
        /// </summary>
        public static PaymentProfileManager Instance
        {
            get { return Nested.instance; }
        }
     
        /// <summary>
        /// Finds a profile by exact match first, then by relaxing conditions one field at a time.
        /// Returns null if even the fully relaxed search finds nothing.
        /// </summary>
        private PaymentProfileInfo GetProfileInfo(PaymentProfileParams fltParamValues, bool isInternal)
        {
            // A new filter is needed on every call because the code below sets NullMasked on its
            // field objects, and those flags would otherwise leak into the next lookup.
            PaymentProfileFilter filter = new PaymentProfileFilter();

            List<Expression> paramValues;
            List<FieldExpression> profiles;
            // isInternal selects the company or third-party lists. The casts hold because
            // GetCompanyProfileInfo and GetThpProfileInfo each pass their own subtype.
            if (isInternal)
            {
                paramValues = ((CompanyProfileParams)fltParamValues).GetCmpParamList();
                profiles = filter.GetCompanySearchConditionsList();
            }
            else
            {
                paramValues = ((ThpProfileParams)fltParamValues).GetThpParamList();
                profiles = filter.GetThirdPartySearchConditionsList();
            }
       
            // paramValues and profiles are paired by position, so both lists must have the same
            // length and order. A shorter profiles list would throw on profiles[index].
            int index = 0;
            foreach (Expression filterParam in paramValues)
            {
                // The cast requires every list element to be a ParamExpression.
                ParamExpression parameter = (ParamExpression)filterParam;
                // Only null counts as "not supplied". An empty string is still added as a
                // condition and must match exactly.
                bool paramValueEmpty = (parameter.Value == null);
                if (paramValueEmpty)
                {
                    // Fields with no value are masked from the start, and no equality condition is
                    // added for them.
                    profiles[index].NullMasked = true;
                }
                else
                {
                    // profiles[index] is the filter's own field object, so masking it later
                    // affects the condition built here.
                    filter.AddExpression((profiles[index] == paramValues[index]));
                }
				index++;
			}
			
            // This first search uses every supplied value, which makes it the most specific match.
            PaymentProfileInfo profile = GetProfileInfo(filter);
            if (profile != null)
                return profile;

            // The masks accumulate and are never cleared. Example with company params where only
            // CountryCode and TransactionCode are set: indexes 0 to 6 are already masked and
            // skipped. Index 7 (country) is masked and a search runs. If that finds nothing, index
            // 8 (transaction) is also masked and one last search runs with everything masked.
            int profilesCount = profiles.Count;
			for (int i = 0; i < profilesCount; i++)
			{
				if (!profiles[i].NullMasked)
				{
					profiles[i].NullMasked = true;
                    profile = GetProfileInfo(filter);
                    if (profile != null)
                        return profile;
				}
			}
			
			return null;
        }

        /// <summary>
        /// Runs the filter against the loaded data and returns the ProfileInfo of the accessor's
        /// current entry. Returns null when nothing matches or the current entry is null.
        /// </summary>
        private PaymentProfileInfo GetProfileInfo(PaymentProfileFilter filter)
        {
            var chkAccessor = SearchLoaded(filter);
            if (chkAccessor != null && chkAccessor.Count > 0)
            {
                var result = chkAccessor.Current;
                if (result == null)
                    return null;
                return result.ProfileInfo;
            }
            return null;
        }

        /// <summary>
        /// Third-party lookup, with values ordered as in GetThpParamList.
        /// </summary>
        public PaymentProfileInfo GetThpProfileInfo(ThpProfileParams fltParams)
        {
            return GetProfileInfo(fltParams, false);
        }

        /// <summary>
        /// Company lookup, with values ordered as in GetCmpParamList.
        /// </summary>
        public PaymentProfileInfo GetCompanyProfileInfo(CompanyProfileParams fltParams)
        {
            return GetProfileInfo(fltParams, true);
        }

        /// <summary>
        /// Counts the loaded profiles whose FORMAT_TYPE equals formatType.
        /// </summary>
        public int GetProfilesByFormat(int formatType)
        {
            var filter = new PaymentProfileFilter();
            filter.AddExpression(filter.FormatTypeFilter == formatType);
            var profiles = SearchLoaded(filter);
            return profiles.Count;
        }

        /// <summary>
        /// Counts the loaded profiles whose ADDITIONAL_FORMAT equals subFormat.
        /// </summary>
        public int GetProfilesBySubFormat(int subFormat)
        {
            var filter = new PaymentProfileFilter();
            filter.AddExpression(filter.SubFormatTypeFilter == subFormat);
            var profiles = SearchLoaded(filter);
            return profiles.Count;
        }

        /// <summary>
        /// Adds both the format and sub-format conditions to one filter and returns how many loaded
        /// profiles it finds.
        /// </summary>
        public  int GetProfilesByFormat(int formatType, int subFormat)
        {
            var filter = new PaymentProfileFilter();
            filter.AddExpression(filter.FormatTypeFilter == formatType);
            filter.AddExpression(filter.SubFormatTypeFilter == subFormat);
            var profiles = SearchLoaded(filter);
            return profiles.Count;
        }

        /// <summary>
        /// Only raises the flag. The reload itself runs on the next Instance read, inside
        /// Nested.instance.
        /// </summary>
        public void OnVersionChaged()
        {
            isRefreshNeeded = true;
        }
    }

    /// <summary>
    /// Holds the payer and routing values shared by both lookup kinds. A null value means "not
    /// supplied", and the lookup masks that field.
    /// </summary>
    public class PaymentProfileParams
    {
        private string _transactionCode;
        private string _countryCode;
        private string _branchCode;
        private string _payerCode;
        private string _payerAccCode;
        private int? _payerAccIDMain;

        public PaymentProfileParams()
        {
            _transactionCode = null;
            _countryCode = null;
            _branchCode = null;
            _payerCode = null;
            _payerAccCode = null;
            _payerAccIDMain = null;
        }

        public string TransactionCode
        {
            get { return _transactionCode; }
            set { _transactionCode = value; }
        }
        public string CountryCode
        {
            get { return _countryCode; }
            set { _countryCode = value; }
        }
        public string BranchCode
        {
            get { return _branchCode; }
            set { _branchCode = value; }
        }
        public string PayerCode
        {
            get { return _payerCode; }
            set { _payerCode = value; }
        }
        public string PayerAccCode
        {
            get { return _payerAccCode; }
            set { _payerAccCode = value; }
        }
        /// <summary>
        /// Nullable so an unset account ID stays null. The param lists turn it into its string form
        /// only when it has a value.
        /// </summary>
        public int? PayerAccIDMain
        {
            get { return _payerAccIDMain; }
            set { _payerAccIDMain = value; }
        }
    }

    /// <summary>
    /// Adds the company payee account and beneficiary values to the shared parameters for
    /// GetCompanyProfileInfo.
    /// </summary>
    public class CompanyProfileParams : PaymentProfileParams
    {
        private string _payeeAccCode;
        private int? _payeeAccIDMain;
        private string _beneficiaryCode;

        public CompanyProfileParams()
        {
            _payeeAccCode = null;
            _payeeAccIDMain = null;
            _beneficiaryCode = null;
        }

        public string CmpPayeeAccCode
        {
            get { return _payeeAccCode; }
            set { _payeeAccCode = value; }
        }
        public int? CmpPayeeAccIDMain
        {
            get { return _payeeAccIDMain; }
            set { _payeeAccIDMain = value; }
        }
        public string CmpBeneficiaryCode
        {
            get { return _beneficiaryCode; }
            set { _beneficiaryCode = value; }
        }

        /// <summary>
        /// The order here must match PaymentProfileFilter.GetCompanySearchConditionsList position
        /// for position. Integer IDs are passed as strings, and null stays null so that field gets
        /// masked.
        /// </summary>
        public List<Expression> GetCmpParamList()
        {
            List<Expression> result = new List<Expression>();
            result.Add(CmpBeneficiaryCode);
            result.Add(CmpPayeeAccIDMain == null? null: CmpPayeeAccIDMain.ToString());
            result.Add(CmpPayeeAccCode);
            result.Add(PayerAccIDMain == null ? null : PayerAccIDMain.ToString());
            result.Add(PayerAccCode);
            result.Add(PayerCode);
            result.Add(BranchCode);
            result.Add(CountryCode);
            result.Add(TransactionCode);
            return result;
        }
    }

    /// <summary>
    /// Adds the third-party payee, beneficiary, currency and account values to the shared
    /// parameters for GetThpProfileInfo.
    /// </summary>
    public class ThpProfileParams : PaymentProfileParams
    {
        private string _payeeCode;
        private string _beneficiaryCode;
        private string _payeeCurrencyCode;
        private int? _payeeAccIDMain;

        public ThpProfileParams()
        {
            _payeeCode = null;
            _beneficiaryCode = null;
            _payeeCurrencyCode = null;
            _payeeAccIDMain = null;
        }
        
        public string ThpPayeeCode
        {
            get { return _payeeCode; }
            set { _payeeCode = value; }
        }
        public string ThpBeneficiaryCode
        {
            get { return _beneficiaryCode; }
            set { _beneficiaryCode = value; }
        }
        public string ThpPayeeCurrencyCode
        {
            get { return _payeeCurrencyCode; }
            set { _payeeCurrencyCode = value; }
        }
        public int? ThpPayeeAccIDMain
        {
            get { return _payeeAccIDMain; }
            set { _payeeAccIDMain = value; }
        }

        /// <summary>
        /// Must list ten values in the order of
        /// PaymentProfileFilter.GetThirdPartySearchConditionsList. A missing or reordered entry
        /// would pair a value with the wrong column.
        /// </summary>
        public List<Expression> GetThpParamList()
        {
            List<Expression> result = new List<Expression>();
            result.Add(ThpPayeeAccIDMain == null ? null : ThpPayeeAccIDMain.ToString() );
            result.Add(ThpPayeeCurrencyCode);
            result.Add(ThpBeneficiaryCode);
            result.Add(ThpPayeeCode);
            result.Add(PayerAccIDMain == null ? null : PayerAccIDMain.ToString());
            result.Add(PayerAccCode);
            result.Add(PayerCode);
            result.Add(BranchCode);
            result.Add(CountryCode);
            result.Add(TransactionCode);
            return result;
        }
    }
}
