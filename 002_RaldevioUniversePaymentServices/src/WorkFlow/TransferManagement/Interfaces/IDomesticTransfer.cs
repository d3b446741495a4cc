/*
 * Joins the external payee, typed payment and domestic members into the domestic transfer
 * contract, and adds the beneficiary reference, due date, identifiers, suffixes and an RTGS flag.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
  public  interface IDomesticTransfer :
        IPaymentExternalBaseEntity, ITypedPaymentBaseEntity, IDomesticBaseEntity
    {
        string BenefRef { get; set; }
        bool Direct { get; set; }
        DateTime DueDate { get; set; }
        bool GoodsPurchase { get; set; }
        string ISINCode { get; set; }
        string NIF { get; set; }
        string NOF { get; set; }
        /// <summary>
        /// Both suffixes are nullable ints, so they can be left without a value, unlike the
        /// non-nullable DueDate.
        /// </summary>
        int? ApplicantSuffix { get; set; }
        int? CompanySuffix { get; set; }
        bool RTGSFlag { get; set; }
        
    }
}
