namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    /// <summary>
    /// Domestic treasury transfer between the group's own accounts; combines the internal, typed and
    /// domestic bases.
    /// </summary>
    public interface IDomesticTreasuryTransfer :
        IPaymentInternalBaseEntity, IPOInternalBaseEntity, ITypedPaymentBaseEntity, IDomesticBaseEntity
    {
    }
}
