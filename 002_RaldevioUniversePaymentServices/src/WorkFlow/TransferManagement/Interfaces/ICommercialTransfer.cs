/*
 * Declares the contract for a commercial transfer: an external, typed payment with a disbursement
 * account, financing and interest terms, a commercial method of payment, and a set of invoices
 * with a total.
 */
using System;
using System.Collections.Generic;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
 public    interface ICommercialTransfer :
        IPaymentExternalBaseEntity, ITypedPaymentBaseEntity
    {
        string DisbursementAccount { get; set; }
        int? DisbursementAccountID { get; set; }
        /// <summary>
        /// This uses the same InternationalAllocationOfCharges type as IInternationalBaseEntity,
        /// not the domestic charge type.
        /// </summary>
        InternationalAllocationOfCharges DisbursementFlag { get; set; }

        string CommercialFunction { get; set; }
        FinancingMode FinancingFlag { get; set; }
        decimal InterestMargin { get; set; }
        string InterestRate { get; set; }
        CommercialMethodOfPayment MethodOfPayment { get; set; }
        string MethodOfPaymentComment { get; set; }
        string THPBeneficiaryCode { get; set; }
        string THPPayeeCodeCom { get; set; }
        DateTime ValueDateCom { get; set; }

        /// <summary>
        /// The property returns an IEnumerator, not an IEnumerable, so callers walk it with
        /// MoveNext and Current and cannot use foreach on it directly.
        /// </summary>
        System.Collections.Generic.IEnumerator<CommecialInvoice> Invoices
        {get;}
        /// <summary>
        /// The total is returned as a decimal, so summing invoice amounts avoids binary
        /// floating-point rounding.
        /// </summary>
        decimal GetInvoicesTotal();
    }
}
