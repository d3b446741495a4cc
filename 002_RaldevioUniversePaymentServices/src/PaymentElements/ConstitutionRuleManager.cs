/*
 * Maps rows of the GRP_RULES_TRANSFER table onto ConstitutionRule entities, builds filters over
 * that table, and exposes a manager singleton that loads itself on first use.
 * ConstitutionRuleFields holds the column names, and ConstitutionRuleAttributes holds the names
 * passed to SetPropertyValue. TableBinding attributes tie each protected property of
 * ConstitutionRule to one column. Nine more columns are bound through the attributes on RuleInfo,
 * each naming a ConstitutionRuleInfo property and, for flags and enums, a converter type, so one
 * child object carries them. ConstitutionRuleFilter builds typed expressions from the same column
 * constants and uses the ID expression as its primary-key filter.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.PaymentElements.DataSets;

namespace Raldevio.Universe.Payment.Services.PaymentElements
{
    using Raldevio.Universe.Core.DbInteraction.Filters;
    using DataSets = Raldevio.Universe.Payment.Services.PaymentElements.DataSets;
    using Raldevio.Universe.Kernel.Data;

    #region db naming

    /// <summary>
    /// Both the entity bindings and ConstitutionRuleFilter read these strings, so changing a value
    /// changes the mapping and the generated queries together.
    /// </summary>
    internal class ConstitutionRuleFields 
    {
        internal const string TableName = "GRP_RULES_TRANSFER";
        internal const string RuleID = "GRP_RULES_TRANSFER_ID";
        internal const string TransactionCode = "TRANSACTION_CODE";
        internal const string BranchCode = "BRANCH_CODE";
        internal const string CompanyCode = "CMP_CODE";
        internal const string Description = "DESCRIPTION";
        internal const string Description2 = "DESCRIPTION2";
        /// <summary>
        /// The bindings use only the string value. The constant name does not have to match the
        /// column text, as in MultiCurrencyFlag, which holds FLAG_MONO_CUR, and LimitFlag, which
        /// holds FLAG_MULTI_LIG.
        /// </summary>
        internal const string MultiCurrencyFlag = "FLAG_MONO_CUR";
        internal const string MultiDateFlag = "FLAG_MONO_DATE";
        internal const string AlertFlag = "FLAG_ALERTE";
        internal const string LimitFlag = "FLAG_MULTI_LIG";
        /// <summary>
        /// This is the only RuleInfo column bound without a converter, so it is read directly into
        /// the int MaximumOrders property.
        /// </summary>
        internal const string MaximumOrders = "MAX_LIGNES";
        internal const string DebitType = "MODE_DEBIT";
        internal const string MaturityFlag = "EXP_TRANSF_TYPE";
        internal const string MaturityType = "EXP_TRANSF_VALUE";
        internal const string CCD = "EXP_TRANSF_ACTION";
        internal const string RowVersion = "ROWVERSION";
    }

    /// <summary>
    /// There are entries only for the six properties bound directly on ConstitutionRule. The
    /// RuleInfo values use ConstitutionRuleInfoAttributes instead.
    /// </summary>
    internal class ConstitutionRuleAttributes
    {
        internal const string RuleID = "RuleID";
        internal const string TransactionCode = "TransactionCode";
        internal const string BranchCode = "BranchCode";
        internal const string CompanyCode = "CompanyCode";
        internal const string Description = "Description";
        internal const string Description2 = "Description2";
    }

    #endregion

    public class ConstitutionRule : BaseEntity
	{	
		private int m_ruleID;
		private string m_transactionCode;
		private string m_branchCode;
		private string m_companyCode;
		private string m_description;
		private string m_description2;
        /// <summary>
        /// Stays null until RuleInfo is first read.
        /// </summary>
        private ConstitutionRuleInfo m_ruleInfo = null;

        /// <summary>
        /// This column is also the one that ConstitutionRuleFilter.PK_Filter targets, and its int
        /// type matches the manager's int key type argument.
        /// </summary>
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.RuleID)]
        protected int RuleID
		{
			get{return this.m_ruleID;}
            // Each setter goes through the base SetPropertyValue with the field passed by ref, so
            // the base class handles every change under the attribute name given, instead of the
            // field being assigned directly.
            set { SetPropertyValue<int>(ConstitutionRuleAttributes.RuleID, ref m_ruleID, value); }
		}
	
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TransactionCode)]
        protected string TransactionCode
		{
			get{return this.m_transactionCode;}
            set { SetPropertyValue<string>(ConstitutionRuleAttributes.TransactionCode, ref m_transactionCode, value); }
		}
	
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.BranchCode)]
        protected string BranchCode
		{
			get{return this.m_branchCode;}
            set { SetPropertyValue<string>(ConstitutionRuleAttributes.BranchCode, ref m_branchCode, value); }
		}
	
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.CompanyCode)]
        protected string CompanyCode
		{
			get{return this.m_companyCode;}
            set { SetPropertyValue<string>(ConstitutionRuleAttributes.CompanyCode, ref m_companyCode, value); }
		}
	
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.Description)]
        protected string Description
		{
			get{return this.m_description;}
            set { SetPropertyValue<string>(ConstitutionRuleAttributes.Description, ref m_description, value); }
		}
	
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.Description2)]
        protected string Description2
		{
			get{return this.m_description2;}
            set { SetPropertyValue<string>(ConstitutionRuleAttributes.Description2, ref m_description2, value); }
		}

        /// <summary>
        /// The third argument of each attribute names the ConstitutionRuleInfo property that
        /// receives the column. For example, FLAG_MONO_CUR passes through BoolPropertyConverter
        /// into MultiCurrencyFlag, and MODE_DEBIT passes through
        /// ConstitutionDebitTypePropertyConverter into DebitType. Adding a value requires a column
        /// constant, a property, an attribute name and a binding here.
        /// </summary>
        [TableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.MaximumOrders, "MaximumOrders")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.MultiCurrencyFlag, typeof(Kernel.Entities.BoolPropertyConverter), "MultiCurrencyFlag")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.MultiDateFlag, typeof(Kernel.Entities.BoolPropertyConverter), "MultiDateFlag")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.AlertFlag, typeof(Kernel.Entities.BoolPropertyConverter), "AlertFlag")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.DebitType, typeof(ConstitutionDebitTypePropertyConverter), "DebitType")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.LimitFlag, typeof(Kernel.Entities.BoolPropertyConverter), "LimitFlag")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.MaturityFlag, typeof(Kernel.Entities.BoolPropertyConverter), "MaturityFlag")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.MaturityType, typeof(ConstitutionMaturityTypePropertyConverter), "MaturityType")]
        [ConvertableTableBinding(Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.TableName, Raldevio.Universe.Payment.Services.PaymentElements.ConstitutionRuleFields.CCD, typeof(ConstitutionCCDPropertyConverter), "CCD")]
        public ConstitutionRuleInfo RuleInfo
        {
            get
            {
                // The property has a getter only and no setter, so every read after the first
                // returns the same child object for this entity.
                if (m_ruleInfo == null)
                {
                    // Passes this rule as the owner through the ConstitutionRuleInfo(BaseEntity)
                    // constructor, which hands it to the BaseEntity base.
                    m_ruleInfo = new ConstitutionRuleInfo(this);
                }
                return m_ruleInfo;
            }
        }
	}

    #region new rule info

    /// <summary>
    /// The RuleInfo bindings repeat these names as string literals instead of referencing these
    /// constants, so a rename has to be made in both places.
    /// </summary>
    public class ConstitutionRuleInfoAttributes
    {
        public const string MultiCurrencyFlag = "MultiCurrencyFlag";
        public const string MultiDateFlag = "MultiDateFlag";
        public const string AlertFlag = "AlertFlag";
        public const string LimitFlag = "LimitFlag";
        public const string MaximumOrders = "MaximumOrders";
        public const string DebitType = "DebitType";
        public const string MaturityFlag = "MaturityFlag";
        public const string MaturityType = "MaturityType";
        public const string CCD = "CCD";
    }


    /// <summary>
    /// Holds the nine values bound on RuleInfo. The owner constructor is the one RuleInfo uses, and
    /// the parameterless one creates an instance with no owner.
    /// </summary>
    public class ConstitutionRuleInfo : BaseEntity 
    {
        private bool m_multiCurrencyFlag;
        private bool m_multiDateFlag;
        private bool m_alertFlag;
        private bool m_limitFlag;
        private int m_maximumOrders;
        private ConstitutionDebitType m_debitType;
        private bool m_maturityFlag;
        private ConstitutionMaturityType m_maturityType;
        private ConstitutionCCD m_ccd;

        /// <summary>
        /// Creates an instance with no owner entity.
        /// </summary>
        public ConstitutionRuleInfo() : base() { }
        public ConstitutionRuleInfo(BaseEntity ownerEntity) : base(ownerEntity) { }

        public bool MultiCurrencyFlag
        {
            get { return m_multiCurrencyFlag; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.MultiCurrencyFlag, ref m_multiCurrencyFlag, value); }
        }

        public bool MultiDateFlag
        {
            get { return m_multiDateFlag; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.MultiDateFlag, ref m_multiDateFlag, value); }
        }

        public bool AlertFlag
        {
            get { return m_alertFlag; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.AlertFlag, ref m_alertFlag, value); }
        }

        public bool LimitFlag
        {
            get { return m_limitFlag; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.LimitFlag, ref m_limitFlag, value); }
        }

        public int MaximumOrders
        {
            get { return m_maximumOrders; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.MaximumOrders, ref m_maximumOrders, value); }
        }

        public ConstitutionDebitType DebitType
        {
            get { return m_debitType; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.DebitType, ref m_debitType, value); }
        }

        public bool MaturityFlag
        {
            get { return m_maturityFlag; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.MaturityFlag, ref m_maturityFlag, value); }
        }

        public ConstitutionMaturityType MaturityType
        {
            get { return m_maturityType; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.MaturityType, ref m_maturityType, value); }
        }

        public ConstitutionCCD CCD
        {
            get { return m_ccd; }
            set { SetPropertyValue(ConstitutionRuleInfoAttributes.CCD, ref m_ccd, value); }
        }
    }

    /// <summary>
    /// Each converter maps between its enum and a short, so the three enum columns are stored as
    /// short numbers.
    /// </summary>
    public class ConstitutionDebitTypePropertyConverter : EnumNumBaseConverter<ConstitutionDebitType, short> { }
    public class ConstitutionMaturityTypePropertyConverter : EnumNumBaseConverter<ConstitutionMaturityType, short> { }
    public class ConstitutionCCDPropertyConverter : EnumNumBaseConverter<ConstitutionCCD, short> { }
    #endregion

    /// <summary>
    /// Query filter over GRP_RULES_TRANSFER. Only the ID and the three code columns can be
    /// filtered; the description and RuleInfo columns have no expression here.
    /// </summary>
    public class ConstitutionRuleFilter : BaseFilter
    {
        public readonly FieldExpression RuleIDFilter;
        public readonly FieldExpression TransactionCodeFilter;
        public readonly FieldExpression BranchCodeFilter;
        public readonly FieldExpression CompanyCodeFilter;

        /// <summary>
        /// Creates the four public expressions once per filter, each named after its field.
        /// </summary>
        public ConstitutionRuleFilter() : base()
        {
            RuleIDFilter=NewRuleIDFilter("RuleIDFilter");
            TransactionCodeFilter=NewTransactionCodeFilter("TransactionCodeFilter");
            BranchCodeFilter=NewBranchCodeFilter("BranchCodeFilter");
            CompanyCodeFilter=NewCompanyCodeFilter("CompanyCodeFilter");
        }

        /// <summary>
        /// Returns the same RuleIDFilter instance on every call, so setting a condition on one also
        /// sets it on the other.
        /// </summary>
        public override Expression PK_Filter
		{
			get{return RuleIDFilter;}
		}

        /// <summary>
        /// The ID is typed as Integer, and the three codes are typed as NVarChar.
        /// </summary>
        public FieldExpression NewRuleIDFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.Integer, ConstitutionRuleFields.TableName, ConstitutionRuleFields.RuleID, exprName);
		}
        /// <summary>
        /// Passes String.Empty as the name, so each call returns a new unnamed expression, separate
        /// from the readonly RuleIDFilter field.
        /// </summary>
        public FieldExpression NewRuleIDFilter()
		{
			return NewRuleIDFilter(String.Empty);
		}
        public FieldExpression NewTransactionCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar, ConstitutionRuleFields.TableName, ConstitutionRuleFields.TransactionCode, exprName);
		}
        public FieldExpression NewTransactionCodeFilter()
		{
			return NewTransactionCodeFilter(String.Empty);
		}
        public FieldExpression NewBranchCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar, ConstitutionRuleFields.TableName, ConstitutionRuleFields.BranchCode, exprName);
		}
        public FieldExpression NewBranchCodeFilter()
		{
			return NewBranchCodeFilter(String.Empty);
		}
        public FieldExpression NewCompanyCodeFilter(string exprName)
		{
			return CreateFieldExpression(TypeDescriptor.NVarChar, ConstitutionRuleFields.TableName, ConstitutionRuleFields.CompanyCode, exprName);
		}
        public FieldExpression NewCompanyCodeFilter()
		{
			return NewCompanyCodeFilter(String.Empty);
		}
    }

    /// <summary>
    /// The type arguments give the entity, its dataset, the int key type and the filter used by the
    /// manager.
    /// </summary>
    public class ConstitutionRuleManager : BaseEntityManagerWithDefAccessor<ConstitutionRule, dsConstitutionRules, int, ConstitutionRuleFilter>
    {
        #region singleton implementation

        /// <summary>
        /// Holding the instance in a nested class delays construction until Nested is first used,
        /// which means the first read of Instance.
        /// </summary>
        class Nested
        {
            internal static readonly ConstitutionRuleManager m_Inst = new ConstitutionRuleManager();

            /// <summary>
            /// A static constructor runs once per application domain, so Load also runs only once.
            /// If Load throws, Nested fails to initialise, and every later read of Instance throws
            /// TypeInitializationException.
            /// </summary>
            static Nested()
            {
                m_Inst.Load();
            }
        }

        /// <summary>
        /// Callers get an instance that has already run Load.
        /// </summary>
        public static ConstitutionRuleManager Instance
        {
            get { return Nested.m_Inst; }
        }

        /// <summary>
        /// The constructor is protected, so outside code cannot create a second manager and must go
        /// through Instance.
        /// </summary>
        protected ConstitutionRuleManager()
            : base()
        {
        }

        #endregion
    }
}
