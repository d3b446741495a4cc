/*
 * Builds query field expressions over the PAY_TRN_MODEL_LINK columns, one per TransferModelLink
 * property, with the column type each needs. The constructor creates a default named expression
 * for every column. The manager compares these expressions to values and adds them with
 * AddExpression to form a search. The public New*Filter methods create further expressions on the
 * same column under other names. PK_Filter ties the key lookup to TM_LINK_ID.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements
{
    using Raldevio.Universe.Kernel.Data;
    using Raldevio.Universe.Core.DbInteraction.Filters;

    public class TransferModelLinkFilter : BaseFilter
    {
        /// <summary>
        /// Assigned once in the constructor; because the manager also sets NullMasked on them per
        /// search, it builds a new filter for each search.
        /// </summary>
        public readonly FieldExpression LinkIdFilter;
        public readonly FieldExpression TransactionTypeFilter;
        public readonly FieldExpression TransactionCodeFilter;
        public readonly FieldExpression CompanyCodeFilter;
        public readonly FieldExpression AccountCodeFilter;
        public readonly FieldExpression BranchCodeFilter;
        public readonly FieldExpression TemplateCodeFilter;

        public TransferModelLinkFilter() : base()
        {
            // The expression names are plain literals and don't all match the field names exactly,
            // for example "LinkIDFilter".
            LinkIdFilter = NewLinkIdFilter("LinkIDFilter");
            TransactionTypeFilter = NewTransactionTypeFilter("TransactionTypeFilter");
            TransactionCodeFilter = NewTransactionCodeFilter("TransactionCodeFilter");
            CompanyCodeFilter = NewCompanyCodeFilter("CompanyCodeFilter");
            AccountCodeFilter = NewAccountCodeFilter("AccountCodeFilter");
            BranchCodeFilter = NewBranchCodeFilter("BranchCodeFilter");
            TemplateCodeFilter = NewTemplateCodeFilter("TemplateCodeFilter");
        }

        public FieldExpression NewLinkIdFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "PAY_TRN_MODEL_LINK", "TM_LINK_ID", exprName);
        }

        public FieldExpression NewTransactionTypeFilter(string exprName)
        {
            // Compared as an integer, so callers cast the enum, as in
            // (int)transfer.TransactionType.
            return CreateFieldExpression(TypeDescriptor.Integer, "PAY_TRN_MODEL_LINK", "TRANSACTION_TYPE", exprName);
        }

        public FieldExpression NewTransactionCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAY_TRN_MODEL_LINK", "TRANSACTION_CODE", exprName);
        }

        public FieldExpression NewCompanyCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAY_TRN_MODEL_LINK", "CMP_CODE", exprName);
        }

        public FieldExpression NewAccountCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAY_TRN_MODEL_LINK", "ACC_CODE", exprName);
        }

        public FieldExpression NewBranchCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAY_TRN_MODEL_LINK", "BRANCH_CODE", exprName);
        }

        public FieldExpression NewTemplateCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAY_TRN_MODEL_LINK", "MODEL_CODE", exprName);
        }

        /// <summary>
        /// The primary-key expression is the same instance as LinkIdFilter, not a separate one.
        /// </summary>
        public override Expression PK_Filter
        {
            get
            {
                return LinkIdFilter;
            }
        }
    }    
}
