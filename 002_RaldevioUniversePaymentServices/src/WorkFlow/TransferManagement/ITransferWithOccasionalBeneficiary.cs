/*
 * Declares what a transfer with an occasional beneficiary offers: a flag, deletion of that
 * beneficiary entity, and saving it to a data set or to the database. It has no access modifier,
 * so it is internal to its assembly.
 */
using System;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    interface ITransferWithOccasionalBeneficiary
    {
        Boolean BeneficiaryTHPOccasionalFlag { get; set; }
        void DeleteOccasionalBeneficiaryEntity();
        void SaveOccasionalBeneficiaryEntityToDataSet();
        /// <summary>
        /// Besides the update mode, target and transaction mode, the caller chooses whether only
        /// records modified in the calling thread are written.
        /// </summary>
        void SaveOccasionalBeneficiaryEntityToDB(DataSetHelperUpdateMode updateMode, bool updateOnlyRecordsModifiedInCallingThread, DataSetUpdateTarget updateTarget, EntityManagerManagerTransactionMode transactionMode);
    }
}
