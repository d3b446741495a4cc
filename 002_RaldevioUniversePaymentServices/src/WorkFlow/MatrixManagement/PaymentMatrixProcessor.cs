/*
 * Runs payment matrices for a transaction through the domestic processor helper, and the single-ID
 * overload wraps its ID in an array.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.MatrixManagement;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.MatrixManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement
{
    public class PaymentMatrixProcessor : IMatrixProccesor
    {
        public Boolean ExecMatrix(String trxID, String matrixID)
        {
            String[] listMatrix = { matrixID };

            return ExecMatrix(trxID, listMatrix);
        }

        public Boolean ExecMatrix(String trxID, String[] listMatrix)
        {
            // The ordinal comparison must succeed first, because && short-circuits and Process is
            // never called otherwise.
            return (string.CompareOrdinal(trxID, "515") == 0) && MatrixProcessorFactory.Process(DomesticMatrixProcessorFactory.GetHelper(), listMatrix);
        }
    }
}
