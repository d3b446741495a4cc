namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    /// <summary>
    /// Generic payment order, validated with both the external and the internal payee rules.
    /// </summary>
    public interface IPaymentOrder :
        IPaymentExternalBaseEntity, IPOInternalBaseEntity
    {
    }
}
