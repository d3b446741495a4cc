/*
 * An entity that maps a transaction type and transaction code, optionally narrowed by company,
 * account and branch codes, to a template code, with each property bound to a column of
 * PAY_TRN_MODEL_LINK. Every setter goes through SetPropertyValue with the property's name, so the
 * base entity sees each assignment. Validation comes from a lazily created
 * TransferModelLinkValidator, which checks the transaction type against a fixed set and asks
 * TransferModelLinkManager whether an equal link already exists.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements
{
    using Raldevio.Universe.Kernel.Entities;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;
    using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
    using Raldevio.Universe.Payment.Services.CommonElements.Validators;  
    using Raldevio.Universe.Setup.Services.CashFlowModel;

    /// <summary>
    /// Entity, containing Transaction and Model codes links. 
    /// </summary>
    public class TransferModelLink : BaseBaseEntity
    {
        int m_ID;
        /// <summary>
        /// Held as the enum; the converter named on the property's binding maps it to and from the
        /// TRANSACTION_TYPE column, which the filter treats as an integer.
        /// </summary>
        TransactionCategories m_TransactionType;    
        private string m_TransactionCode;
        private string m_CompanyCode;
        private string m_AccountCode;
        private string m_BranchCode;
        private string m_TemplateCode;
        TransferModelLinkValidator m_Validator;

        /// <summary>
        /// Resource strings from SR, one per mapped property, exposed to derived classes.
        /// </summary>
        protected string srTransactionType = SR.TransactionType;
        protected string srTransactionCode = SR.Transaction_Code;
        protected string srCompanyCode = SR.CompanyCode;
        protected string srAccountCode = SR.AccountCode;
        protected string srBranchCode = SR.BranchCode;
        protected string srTemplateCode = SR.TemplateCode;


        #region Props

        /// <summary>
        /// TM_LINK_ID is the column that TransferModelLinkFilter.PK_Filter uses, and the manager
        /// compares this ID to exclude the entity itself when checking duplicates on update.
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "TM_LINK_ID")]
        public int ID
        {
            get { return m_ID; }
            set
            {
                // The name is passed as a string literal, so renaming the property does not update
                // it.
                SetPropertyValue("ID", ref m_ID, value);
            }
        }
        /// <summary>
        /// Flow and Transition type. 
        /// </summary>
        [PropertyValidation(true), ConvertableTableBinding("PAY_TRN_MODEL_LINK", "TRANSACTION_TYPE", typeof(TransactionCategoriesPropertyConverter))]
        public TransactionCategories TransactionType
        {
            get
            {
                return m_TransactionType;
            }
            set
            {
                SetPropertyValue("TransactionType", ref m_TransactionType, value);
            }
        }
        /// <summary>
        /// Code of transaction link.
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "TRANSACTION_CODE")]
        [PropertyValidation(true)]
        public string TransactionCode
        {
            get { return m_TransactionCode; }
            // TransactionCode and TemplateCode must both be non-empty for the manager's duplicate
            // search to run; if either is empty, that search returns null and the uniqueness rule
            // passes.
            set { SetPropertyValue("TransactionCode", ref m_TransactionCode, value); }
        }
        /// <summary>
        /// Code of Company
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "CMP_CODE")]
        public string CompanyCode
        {
            get { return m_CompanyCode; }
            // Company, account and branch codes are optional; when one is empty, the manager sets
            // NullMasked on its filter instead of requiring an exact value.
            set { SetPropertyValue("CompanyCode", ref m_CompanyCode, value); }
        }
        /// <summary>
        /// Code of account link.
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "ACC_CODE")]
        public string AccountCode
        {
            get { return m_AccountCode; }
            set { SetPropertyValue("AccountCode", ref m_AccountCode, value); }
        }
        /// <summary>
        /// Value of branch property.
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "BRANCH_CODE")]
        public string BranchCode
        {
            get { return m_BranchCode; }
            set { SetPropertyValue("BranchCode", ref m_BranchCode, value); }
        }
        /// <summary>
        /// Code of model link.
        /// </summary>
        [TableBinding("PAY_TRN_MODEL_LINK", "MODEL_CODE")]
        [PropertyValidation(true)]
        public string TemplateCode
        {
            get { return m_TemplateCode; }
            set { SetPropertyValue("TemplateCode", ref m_TemplateCode, value); }
        }

        public override IBaseValidator Validator
        {
            get 
            {
                // The validator is created on the first read and the same instance is returned
                // afterwards for this entity.
                if (m_Validator == null)
                {
                    m_Validator = new TransferModelLinkValidator();
                }
                return m_Validator;
            }
        }
        #endregion    
    }    
}
