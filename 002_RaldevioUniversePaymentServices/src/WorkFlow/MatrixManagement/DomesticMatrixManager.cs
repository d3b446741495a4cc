/*
 * Defines the payment matrix filter, a singleton entity manager and a repository over it. The
 * filter matches rows by the string MOULD_CODE column and serves as the primary-key filter. The
 * manager is built and loaded the first time Instance is read. A version change only sets a flag,
 * and the next read of Instance reloads the data. The repository pairs the manager with the shared
 * transaction manager.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.MatrixManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Interfaces;
using Raldevio.Universe.Core.DbInteraction.Filters;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement.DataSets;
using Raldevio.Universe.Payment.Services.CommonElements;

namespace Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement
{
    public class DomesticMatrixFilter : BaseFilter
    {
        /// <summary>
        /// Built once per filter, so PK_Filter hands back the same expression object on every call.
        /// </summary>
        private readonly FieldExpression MatrixCodeFilter;
        
        public DomesticMatrixFilter() : base()
        {
            MatrixCodeFilter = NewMatrixCodeFilter("MatrixCodeFilter");
        }

        private FieldExpression NewMatrixCodeFilter(string exprName)
        {
            // The key is typed as a string, matching the string key type the manager and
            // repository are declared with.
            return base.CreateFieldExpression(TypeDescriptor.String, PaymentMatrixDBFields.TableName, "MOULD_CODE", exprName);
        }

        public override Expression PK_Filter
        {
            get
            {
                return MatrixCodeFilter;
            }
        }
    }

    public class PaymentMatrixManager : BaseEntityManagerWithDefAccessor<PaymentMatrix, dsDomesticMatrix, string, DomesticMatrixFilter>, IBaseBaseEntityManager<PaymentMatrix, DomesticMatrixFilter, string, BaseEntityManagerWithDefAccessor<PaymentMatrix, dsDomesticMatrix, string, DomesticMatrixFilter>.AnAccessor>, Setup.Services.VersionManagement.IVersionChangeNotification
    {
        /// <summary>
        /// The holder class's static constructor runs on the first access to one of its members,
        /// which comes from Instance, so construction and the initial Load wait until then.
        /// </summary>
        private static class Nested
        {
            private static readonly PaymentMatrixManager m_instance;

            private static readonly object m_reloadLock = new object();

            static Nested()
            {
                m_instance = new PaymentMatrixManager();
                // Loading inside the static constructor means no caller can obtain the instance
                // before its data is present.
                m_instance.Load();
            }

            public static PaymentMatrixManager InternalInstance
            {
                get
                {
                    // A pending version change triggers a full reload on the next read of
                    // Instance, not when the change is signalled. The check and the reset run
                    // under a lock.
                    VersionReload.IfNeeded(m_reloadLock, ref isRefreshNeeded, m_instance.Load);

                    return m_instance;
                }
            }
        }


        PaymentMatrixManager()
        {
        }
        
        public static PaymentMatrixManager Instance
        {
            get
            {
                return Nested.InternalInstance;
            }
        }

        /// <summary>
        /// This flag is static and internal so the holder class can pass it by reference to the
        /// reload check.
        /// </summary>
        internal static bool isRefreshNeeded = false;
        /// <summary>
        /// Only marks the data as stale, and performs no reload here.
        /// </summary>
        public void OnVersionChaged()
        {
            isRefreshNeeded = true;
        }

        /// <summary>
        /// This explicit interface member forwards to the base search, so callers using the
        /// interface get the base accessor.
        /// </summary>
        AnAccessor IBaseBaseEntityManager<PaymentMatrix, DomesticMatrixFilter, string, AnAccessor>.SearchLoaded(DomesticMatrixFilter e)
        {
            return base.SearchLoaded(e);
        }
    }


    public class PaymentMatrixRepository : BaseEntityReporitory<PaymentMatrix, PaymentMatrixManager, DomesticMatrixFilter, String, PaymentMatrixManager.AnAccessor>
    {
        public PaymentMatrixRepository(PaymentMatrixManager manager)
            : base(manager, BaseTransactionManager.Instance)
        {
        }
    }
}
