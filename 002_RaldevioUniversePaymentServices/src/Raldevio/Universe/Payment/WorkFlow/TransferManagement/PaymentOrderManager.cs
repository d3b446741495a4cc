/*
 * Loads and creates plain payment orders. The manager reads rows of the shared PAYMENT table that
 * are filtered to the PaymentOrder transaction category. It stamps that same category on each new
 * entity, so new orders carry the value the load query selects on.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;

using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
    public class PaymentOrderNotFoundException : EntityNotFoundException { }

    public class PaymentOrderFilter : PaymentFilter
    {
    }

    public class PaymentOrderManager : Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.PaymentEntityManager<PaymentOrder, dsPaymentOrders, PaymentOrderFilter, PaymentOrderManager.PaymentOrderAccessor>
    {

        #region PaymentOrderAccessor Class
        public class PaymentOrderAccessor : PaymentEntityAccessor
        {
        }
        #endregion PaymentOrderAccessor Class

        protected override PaymentOrder DoNewInstance()
		{
            PaymentOrder newitem = base.DoNewInstance();
            newitem.TransactionCategory = TransactionCategories.PaymentOrder;
			
            return newitem;
		}

		protected override void DoCreateAndFillDs()
		{
			m_DSHlpr.MultiTableMode = MultiTableDSHelperMode.OneQuery;
            // The category enum is cast to int before it is formatted into the SQL text, so the
            // query compares the TYPE column with the enum's numeric value and not with its name.
            string strReq = string.Format("SELECT * FROM {0} WHERE {1} = {2}", PaymentTables.PaymentOrder, PaymentOrderFields.TransactionCategory, (int)TransactionCategories.PaymentOrder);
			m_DSHlpr.CreateAndFillDs(PaymentTables.PaymentOrder, PaymentTables.PaymentOrder, strReq);
		}
    }
}
