namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
  /// <summary>
  /// The filter for international treasury transfer
  /// </summary>
  public class InternationalTreasuryTransferFilter : PaymentFilter
  {

  }
}
