/*
 * Builds typed field expressions against the PAYMENT table for querying transfers. Each
 * New...Filter(exprName) passes a type descriptor, the PAYMENT table and one column to the base
 * CreateFieldExpression, and most come with a parameterless overload that passes an empty
 * expression name. The constructor creates two expressions that are held in readonly fields, and
 * ObjectName names the same PAYMENT table that every expression here targets.
 */
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class PaymentFilter : BaseTransferFilter
    {
        /// <summary>
        /// Date expression on DELIVERY_DATE, created once per filter instance.
        /// </summary>
        public readonly FieldExpression RemmitancePeriod_Filter;
        /// <summary>
        /// Boolean expression on EXPORTED, also created once in the constructor.
        /// </summary>
        public readonly FieldExpression Exported_Filter;

        #region .Ctor
        public PaymentFilter()
            : base()
        {
            // Each expression is named after the field that holds it.
            RemmitancePeriod_Filter = NewRemmitancePeriodFilter("RemmitancePeriod_Filter");
            Exported_Filter = NewExportedFilter("Exported_Filter");
        }
        #endregion
        #region IFilter Members

        /// <summary>
        /// Matches the table name used by every CreateFieldExpression call in this class.
        /// </summary>
        public override string ObjectName
        {
            get
            {
                return "PAYMENT";
            }
        }

        public override FieldExpression NewKeyFilter(string exprName)
        {
            // The key is the integer PAYMENT_ID column.
            return CreateFieldExpression(TypeDescriptor.Integer, "PAYMENT", "PAYMENT_ID", exprName);
        }
            
        public FieldExpression NewKeyFilter()
        {
            return NewKeyFilter(string.Empty);
        }

        public override FieldExpression NewOccasionalFlagFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Boolean, "PAYMENT", "THP_EXTRA_FLAG", exprName);
        }
            
        public FieldExpression NewOccasionalFlagFilter()
        {
            return NewOccasionalFlagFilter(string.Empty);
        }

        public override FieldExpression NewReferenceFilter(string exprName)
        {
            // Reference is typed NVarChar, while currency and transaction code use String.
            return CreateFieldExpression(TypeDescriptor.NVarChar, "PAYMENT", "REFERENCE", exprName);
        }
            
        public FieldExpression NewReferenceFilter()
        {
            return NewReferenceFilter(string.Empty);
        }

        public override FieldExpression NewTransactionCategoryFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "PAYMENT", "TYPE", exprName);
        }
            
        public FieldExpression NewTransactionCategoryFilter()
        {
            return NewTransactionCategoryFilter(string.Empty);
        }

        public override FieldExpression NewTransferStatusFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "PAYMENT", "STATUS", exprName);
        }

        public override FieldExpression NewTransferNumberFilter(string exprName)
        {
            // The transfer number reads PAYMENT_CODE as an integer.
            return CreateFieldExpression(TypeDescriptor.Integer, "PAYMENT", "PAYMENT_CODE", exprName);
        }
        
        /// <summary>
        /// Not an override; this expression and the exported one exist only on this class.
        /// </summary>
        public FieldExpression NewRemmitancePeriodFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Date, "PAYMENT", "DELIVERY_DATE", exprName);
        }
            
        public FieldExpression NewRemmitancePeriodFilter()
        {
            return NewRemmitancePeriodFilter(string.Empty);
        }

        public override FieldExpression NewDepositCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.NVarChar, "PAYMENT", "DEPOSIT_CODE", exprName);
        }
            
        public FieldExpression NewDepositCodeFilter()
        {
            return NewDepositCodeFilter(string.Empty);
        }

        public override FieldExpression NewCompanyFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.NVarChar, "PAYMENT", "CMP_CODE", exprName);
        }
            
        public FieldExpression NewCompanyFilter()
        {
            return NewCompanyFilter(string.Empty);
        }

        public override FieldExpression NewThirdPartyFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.NVarChar, "PAYMENT", "CLIENT_CODE", exprName);
        }
            
        public FieldExpression NewThirdPartyFilter()
        {
            return NewThirdPartyFilter(string.Empty);
        }

        public FieldExpression NewExportedFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Boolean, "PAYMENT", "EXPORTED", exprName);
        }
            
        public FieldExpression NewExportedFilter()
        {
            return NewExportedFilter(string.Empty);
        }

        public override FieldExpression NewAmountFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Decimal, "PAYMENT", "AMOUNT", exprName);
        }
            
        public FieldExpression NewAmountFilter()
        {
            return NewAmountFilter(string.Empty);
        }

        public override FieldExpression NewCurrencyFilter(string exprName)
        {
            // Currency code uses String, not NVarChar.
            return CreateFieldExpression(TypeDescriptor.String, "PAYMENT", "CUR_CODE", exprName);
        }
            
        public FieldExpression NewCurrencyFilter()
        {
            return NewCurrencyFilter(string.Empty);
        }

        public override FieldExpression NewOriginFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Integer, "PAYMENT", "ORIGIN", exprName);
        }
            
        public FieldExpression NewOriginFilter()
        {
            return NewOriginFilter(string.Empty);
        }

        public override FieldExpression NewTransactionDateFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Date, "PAYMENT", "BOOK_DATE", exprName);
        }
            
        public FieldExpression NewTransactionDateFilter()
        {
            return NewTransactionDateFilter(string.Empty);
        }

        public override FieldExpression NewTransactionCodeFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.String, "PAYMENT", "TRANSACTION_CODE", exprName);
        }
            
        public FieldExpression NewTransactionCodeFilter()
        {
            return NewTransactionCodeFilter(string.Empty);
        }

        /// <summary>
        /// Calls the override below with an empty name; the order in which the two are declared has
        /// no effect.
        /// </summary>
        public FieldExpression NewCashFlagFilter()
        {
            return NewCashFlagFilter(string.Empty);
        }

        public override FieldExpression NewCashFlagFilter(string exprName)
        {
            return CreateFieldExpression(TypeDescriptor.Boolean, "PAYMENT", "CASH_FLAG", exprName);
        }

        #endregion
    }
}
