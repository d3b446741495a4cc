/*
 * Defines an international transfer between internal accounts. It combines the internal payee
 * account, typed payment and international members, and adds its own beneficiary code and value
 * date beside the inherited CmpBeneficiaryCode and ValueDate.
 */
using System;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;


    public interface IInternationalTreasuryTransfer :
        IPaymentInternalBaseEntity, IPOInternalBaseEntity, ITypedPaymentBaseEntity, IInternationalBaseEntity
    {
        string CmpBeneficiaryCodeIntTre { get; set; }
        DateTime ValueDateIntTre { get; set; }
        
    }
}
