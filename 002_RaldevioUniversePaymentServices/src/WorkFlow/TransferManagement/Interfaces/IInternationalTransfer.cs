/*
 * Defines an international transfer to an external payee: typed payment and international members
 * plus a beneficiary code, identifiers, invoice lines, a value date and suffixes.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    public interface IInternationalTransfer :
        IPaymentExternalBaseEntity, ITypedPaymentBaseEntity, IInternationalBaseEntity
    {
        string THPBeneficiaryCode { get; set; }
        string BenefRef { get; set; }
        bool Direct { get; set; }
        bool GoodsPurchase { get; set; }
        /// <summary>
        /// Invoices here is a StringLines6. The domestic version uses StringLines7 and the
        /// commercial version an IEnumerator.
        /// </summary>
        StringLines6 Invoices { get; }
        string ISINCode { get; set; }
        string NIF { get; set; }
        string NOF { get; set; }
        /// <summary>
        /// ValueDateInt is separate from the inherited ValueDate, so implementers must decide how
        /// the two relate.
        /// </summary>
        DateTime ValueDateInt { get; set; }
        int? ApplicantSuffix { get; set; }
        int? CompanySuffix { get; set; }
        
    }
}
