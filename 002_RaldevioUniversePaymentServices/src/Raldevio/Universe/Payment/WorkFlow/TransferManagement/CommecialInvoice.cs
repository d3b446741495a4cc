/*
 * Maps rows of the COMMERC_INVOICES table to an invoice entity, builds filters over that table,
 * and reads the loaded rows through a manager and its accessor. Each entity property has an
 * attribute naming its column. Properties holding enums also name a converter class that stores
 * the enum as a short. The filter sets up three field expressions once and uses the invoice ID one
 * as its primary-key filter. The manager's lookup combines the transaction-number and site-number
 * expressions, calls Load, and returns a reset accessor whose getters read columns straight from
 * CurrRow.
 */
using System;

using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Entities;
using ManagerAPIAttribute = Raldevio.Universe.Kernel.Data.ManagerAPIAttribute;
using RecordNotFoundException = Raldevio.Universe.Kernel.Data.RecordNotFoundException;
using PaymentWorkFlow = Raldevio.Universe.Payment.WorkFlow;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
    #region CommecialInvoice Class

    //=====================================================================================================
    /// <summary>
    /// Represents a commercial invoice.
    /// </summary>
    //
    public class CommecialInvoice : BaseEntity
    {

        #region Public

        #region Type Property

        /// <summary>
        /// Backs Type, bound to INVOICE_TYPE_CODE. The setter passes the literal "Type" to
        /// SetPropertyValue rather than using nameof, so renaming the property leaves that string
        /// unchanged; the same holds for every property below.
        /// </summary>
        private string m_type;

        [TableBindingAttribute("COMMERC_INVOICES", "INVOICE_TYPE_CODE")]
        public string Type
        {
            get { return m_type; }
            set { SetPropertyValue("Type", ref m_type, value); }
        }

        #endregion

        #region Direction Property

		private InvoiceDirection m_direction;

        /// <summary>
        /// The EXP_REC_FLAG column holds the direction as a number;
        /// InvoiceDirectionPropertyConverter, an EnumNumBaseConverter over short, does the mapping,
        /// and the accessor's GetDirection reads the same column as Int16 and casts it back.
        /// </summary>
        [ConvertableTableBinding("COMMERC_INVOICES", "EXP_REC_FLAG", typeof(InvoiceDirectionPropertyConverter))]
		public InvoiceDirection Direction
		{
			get { return m_direction; }
			set { SetPropertyValue<InvoiceDirection>("Direction", ref m_direction, value); }
		}
        #endregion

        #region InternalReference Property

		private string m_internalReference;

        [TableBinding("COMMERC_INVOICES", "INTERNAL_CODE")]
		public string InternalReference
		{
			get { return m_internalReference; }
			set { SetPropertyValue<string>("InternalReference", ref m_internalReference, value); }
		}
        #endregion

        #region BeneficiaryReference Property

		private string m_beneficiaryReference;

        [TableBinding("COMMERC_INVOICES", "BENEFICIARY_REF")]
		public string BeneficiaryReference
		{
			get { return m_beneficiaryReference; }
			set { SetPropertyValue<string>("BeneficiaryReference", ref m_beneficiaryReference, value); }
		}
        #endregion

        #region IssueDate Property

		/// <summary>
		/// The field is never assigned in this class before a setter runs, so an unset IssueDate
		/// holds default(DateTime), the same as DateTime.MinValue.
		/// </summary>
		private DateTime m_issueDate;

        [TableBinding("COMMERC_INVOICES", "EMISSION_DATE")]
		public DateTime IssueDate
		{
			get { return m_issueDate; }
			set { SetPropertyValue<DateTime>("IssueDate", ref m_issueDate, value); }
		}
        #endregion

        #region PaymentAmount Property

		/// <summary>
		/// PaymentAmount and InvoiceAmount live in separate columns, PAYMENT_AMOUNT and
		/// INVOICE_AMOUNT, and nothing here ties one to the other.
		/// </summary>
		private decimal m_paymentAmount;

        [TableBinding("COMMERC_INVOICES", "PAYMENT_AMOUNT")]
		public decimal PaymentAmount
		{
			get { return m_paymentAmount; }
			set { SetPropertyValue<decimal>("PaymentAmount", ref m_paymentAmount, value); }
		}
        #endregion

        #region InvoiceAmount Property

		private decimal m_invoiceAmount;

        [TableBinding("COMMERC_INVOICES", "INVOICE_AMOUNT")]
		public decimal InvoiceAmount
		{
			get { return m_invoiceAmount; }
			set { SetPropertyValue<decimal>("InvoiceAmount", ref m_invoiceAmount, value); }
		}
        #endregion

        #region DiscrepancyJustification Property

		/// <summary>
		/// Stored through JUSTIFICATION_FLAG as a short, like Direction, Status and
		/// MethodOfCommunication.
		/// </summary>
		private DiscrepancyJustificationType m_discrepancyJustification;

        [ConvertableTableBinding("COMMERC_INVOICES", "JUSTIFICATION_FLAG", typeof(DiscrepancyJustificationTypePropertyConverter))]
		public DiscrepancyJustificationType DiscrepancyJustification
		{
			get { return m_discrepancyJustification; }
			set { SetPropertyValue<DiscrepancyJustificationType>("DiscrepancyJustification", ref m_discrepancyJustification, value); }
		}
        #endregion

        #region Status Property

		private InvoiceStatus m_status;

        [ConvertableTableBinding("COMMERC_INVOICES", "ACCEPTANCE_FLAG", typeof(InvoiceStatusPropertyConverter))]
		public InvoiceStatus Status
		{
			get { return m_status; }
			set { SetPropertyValue<InvoiceStatus>("Status", ref m_status, value); }
		}
        #endregion

        #region MethodOfCommunication Property

		private MethodOfCommunicationType m_methodOfCommunication;

        [ConvertableTableBinding("COMMERC_INVOICES", "COMMUNIC_BY", typeof(MethodOfCommunicationTypePropertyConverter))]
		public MethodOfCommunicationType MethodOfCommunication
		{
			get { return m_methodOfCommunication; }
			set { SetPropertyValue<MethodOfCommunicationType>("MethodOfCommunication", ref m_methodOfCommunication, value); }
		}
        #endregion

        #region CommercialInvoiceID Property

		private int m_commercialInvoiceID;

        /// <summary>
        /// Unlike the other properties, the ID is protected, so outside code cannot set it through
        /// the property. It is bound to COMMERC_INVOICES_ID, the same column PK_Filter targets and
        /// whose type matches the manager's int key type argument.
        /// </summary>
        [TableBinding("COMMERC_INVOICES", "COMMERC_INVOICES_ID")]
        protected int CommercialInvoiceID
		{
			get { return m_commercialInvoiceID; }
			set { SetPropertyValue<int>("CommercialInvoiceID", ref m_commercialInvoiceID, value); }
		}

        #endregion 

        #region SiteNumber

        /// <summary>
        /// SiteNumber is Int16 here. GetSiteNumber widens it to int, and NewSiteNumberFilter
        /// declares the column as TypeDescriptor.Integer, so the three views of this column use
        /// different types.
        /// </summary>
        private System.Int16 m_siteNumber;

        [TableBinding("COMMERC_INVOICES", "SITE_NUMBER")]
        public System.Int16 SiteNumber
        {
            get { return m_siteNumber; }
            set { SetPropertyValue<System.Int16>("SiteNumber", ref m_siteNumber, value); }
        }

        #endregion

        #region TransactionNumber

        /// <summary>
        /// TransactionNumber is bound to PAYMENT_CODE, not a column named after it. The filter and
        /// GetTransactionNumber use PAYMENT_CODE as well, so a change to the binding must be made
        /// in all three places.
        /// </summary>
        private string m_transactionNumber;

        [TableBinding("COMMERC_INVOICES", "PAYMENT_CODE")]
        public string TransactionNumber
        {
            get { return m_transactionNumber; }
            set { SetPropertyValue<string>("TransactionNumber", ref m_transactionNumber, value); }
        }

        #endregion

        #region LineNumber

        private System.Int16 m_lineNumber;

        [TableBinding("COMMERC_INVOICES", "LINE_NB")]
        public System.Int16 LineNumber
        {
            get { return m_lineNumber; }
            set { SetPropertyValue<System.Int16>("LineNumber", ref m_lineNumber, value); }
        }

        #endregion

        #endregion 

    }

    #endregion

    #region Property Converters
    /// <summary>
    /// Each converter is an empty subclass that fixes EnumNumBaseConverter's type arguments to one
    /// enum and short. This gives the binding attributes a concrete type to name with typeof.
    /// </summary>
    public class InvoiceDirectionPropertyConverter : EnumNumBaseConverter<InvoiceDirection, short> { }
    public class InvoiceStatusPropertyConverter : EnumNumBaseConverter<InvoiceStatus, short> { }
    public class DiscrepancyJustificationTypePropertyConverter : EnumNumBaseConverter<DiscrepancyJustificationType, short> { }
    public class MethodOfCommunicationTypePropertyConverter : EnumNumBaseConverter<MethodOfCommunicationType, short> { }
    #endregion 

    #region CommercialInvoice Filter

    /// <summary>
    /// Builds query expressions on COMMERC_INVOICES columns for use with
    /// CommecialInvoicesManager.Load.
    /// </summary>
    public class CommecialInvoicesFilter : BaseFilter
    {
        /// <summary>
        /// These readonly fields are created once in the constructor, each named after its field,
        /// and serve as the standard expressions callers compare against values.
        /// </summary>
        public readonly FieldExpression InvoiceIDFilter;
        public readonly FieldExpression TransactionNumberFilter;
        public readonly FieldExpression SiteNumberFilter;

        public CommecialInvoicesFilter()
        {
            InvoiceIDFilter = NewInvoiceIDFilter("InvoiceIDFilter");
            TransactionNumberFilter = NewTransactionNumberFilter("TransactionNumberFilter");
            SiteNumberFilter = NewSiteNumberFilter("SiteNumberFilter");
        }

        /// <summary>
        /// Returns InvoiceIDFilter, so any code asking this filter for its primary-key expression
        /// gets COMMERC_INVOICES_ID.
        /// </summary>
        public override Expression PK_Filter
        {
            get { return InvoiceIDFilter; }
        }

        /// <summary>
        /// Each New...Filter call creates a fresh FieldExpression, independent of the readonly
        /// fields. The parameterless overloads differ only in passing string.Empty as the name.
        /// </summary>
        public FieldExpression NewInvoiceIDFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "COMMERC_INVOICES", "COMMERC_INVOICES_ID", exprName);
        }
        public FieldExpression NewInvoiceIDFilter()
        {
            return NewInvoiceIDFilter(string.Empty);
        }

        public FieldExpression NewTransactionNumberFilter(string exprName)
        {
            // PAYMENT_CODE is the only column here declared as NVarChar, matching the string
            // TransactionNumber property.
            return CreateFieldExpression(TypeDescriptor.NVarChar, "COMMERC_INVOICES", "PAYMENT_CODE", exprName);
        }
        public FieldExpression NewTransactionNumberFilter()
        {
            return NewTransactionNumberFilter(string.Empty);
        }

        public FieldExpression NewSiteNumberFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "COMMERC_INVOICES", "SITE_NUMBER", exprName);
        }
        public FieldExpression NewSiteNumberFilter()
        {
            return NewSiteNumberFilter(string.Empty);
        }
    }

    #endregion  

    #region CommercialInvoices Manager

    /// <summary>
    /// Type arguments are, in order: the entity, the dataset dsCommecialInvoices, the int key, the
    /// filter and the nested accessor.
    /// </summary>
    public class CommecialInvoicesManager : BaseEntityManager<CommecialInvoice, dsCommecialInvoices, int, CommecialInvoicesFilter, CommecialInvoicesManager.CommecialInvoiceAccessor>
    {
        /// <summary>
        /// Reads column values from CurrRow by column name rather than through the entity's
        /// properties. The names used must match the binding attributes on CommecialInvoice.
        /// </summary>
        public class CommecialInvoiceAccessor : BaseEntityManagerReadOnly<CommecialInvoice, dsCommecialInvoices, int, CommecialInvoicesFilter, CommecialInvoicesManager.CommecialInvoiceAccessor>.Accessor
        {

            #region Public

            public string GetInvoiceType()
            {
                return Database.GetStringValue(CurrRow["INVOICE_TYPE_CODE"]);
            }

            public InvoiceDirection GetDirection()
            {
                // The Int16 flag is cast straight to the enum without a range check, so a stored
                // number with no matching member comes back as an unnamed enum value.
                return (InvoiceDirection)Database.GetInt16Value(CurrRow["EXP_REC_FLAG"]);
            }

            public string GetInternalReference()
            {
                return Database.GetStringValue(CurrRow["INTERNAL_CODE"]);
            }

            public string GetBeneficiaryReference()
            {
                return Database.GetStringValue(CurrRow["BENEFICIARY_REF"]);
            }

            public System.DateTime GetIssueDate()
            {
                return Database.GetDateTimeValue(CurrRow["EMISSION_DATE"]);
            }

            public decimal GetPaymentAmount()
            {
                return Database.GetDecimalValue(CurrRow["PAYMENT_AMOUNT"]);
            }

            public decimal GetInvoiceAmount()
            {
                return Database.GetDecimalValue(CurrRow["INVOICE_AMOUNT"]);
            }

            public DiscrepancyJustificationType GetDiscrepancyJustification()
            {
                return (DiscrepancyJustificationType)Database.GetInt16Value(CurrRow["JUSTIFICATION_FLAG"]);
            }

            public InvoiceStatus GetStatus()
            {
                return (InvoiceStatus)Database.GetInt16Value(CurrRow["ACCEPTANCE_FLAG"]);
            }

            public MethodOfCommunicationType GetMethodOfCommunication()
            {
                return (MethodOfCommunicationType)Database.GetInt16Value(CurrRow["COMMUNIC_BY"]);
            }

            public int GetCommercialInvoiceID()
            {
                return Database.GetInt32Value(CurrRow["COMMERC_INVOICES_ID"]);
            }

            /// <summary>
            /// Reads the column as Int16 and widens it to int on return, so a stored 7 is returned
            /// as the int 7.
            /// </summary>
            public int GetSiteNumber()
            {
                return Database.GetInt16Value(CurrRow["SITE_NUMBER"]);
            }

            public string GetTransactionNumber()
            {
                return Database.GetStringValue(CurrRow["PAYMENT_CODE"]);
            }

            public System.Int16 GetLineNumber()
            {
                return Database.GetInt16Value(CurrRow["LINE_NB"]);
            }

            #endregion 
        }

        #region Public

        /// <summary>
        /// A new filter is built on each call. Both comparisons are added to it before Load runs,
        /// so the load is restricted by transaction number and site number together. The accessor
        /// from GetAccessorForAllInstances is reset before it is returned, so callers get it at its
        /// starting position.
        /// </summary>
        public CommecialInvoiceAccessor GetInvoceByTrxNumSiteNum(string transactionNumber, System.Int16 siteNumber)
        {
            CommecialInvoicesFilter filter = new CommecialInvoicesFilter();
            filter.AddExpression(filter.TransactionNumberFilter == transactionNumber);
            // siteNumber arrives as Int16 and is compared against an expression declared as
            // TypeDescriptor.Integer.
            filter.AddExpression(filter.SiteNumberFilter == siteNumber);
            Load(filter);
            CommecialInvoiceAccessor accessor = GetAccessorForAllInstances();
            accessor.Reset();
            return accessor;
        }

        #endregion 
    }

    #endregion
 
}
