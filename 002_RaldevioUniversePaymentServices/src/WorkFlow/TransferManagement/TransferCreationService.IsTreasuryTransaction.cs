namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    using Raldevio.Universe.Setup.Services.CashFlowModel;

    public partial class TransferCreationService
    {
        /// <summary>
        /// Treasury transfers move cash between the group's own accounts (internal payee, cash flag
        /// set): domestic treasury and international intra-group treasury transfers.
        /// </summary>
        private static bool IsTreasuryTransaction(TransactionCategories transactionType)
        {
            return transactionType == TransactionCategories.DomesticTreasuryTransfer
                || transactionType == TransactionCategories.InternationalTreasuryTransfer;
        }
    }
}
