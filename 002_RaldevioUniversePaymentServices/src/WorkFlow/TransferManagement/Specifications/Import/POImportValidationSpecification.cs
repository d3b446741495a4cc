/*
 * Validates an imported payment order. Base checks always run, then CashFlag picks the internal
 * payee checks when set or the external payee checks otherwise. Results are combined with &=,
 * which never short-circuits, so warnings from both stages accumulate.
 */
using System.Text;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    public class POImportValidationSpecification : Specification<IPaymentBaseEntity>
    {
        protected override bool IsSatisfiedByCompound(IPaymentBaseEntity obj, StringBuilder warnings)
        {
            var res = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            lock (new object())
            {
                if (obj.CashFlag)
                {
                    // The as cast yields null when obj does not implement the interface named for
                    // its CashFlag branch.
                    res &= new InternalImportValidationSpecification()
                           .IsSatisfiedBy(obj as IPOInternalBaseEntity, warnings);
                }
                else
                {
                    res &= new ExternalImportValidationSpecification()
                           .IsSatisfiedBy(obj as IPaymentExternalBaseEntity, warnings);
                }
            }

            return res;
        }
    }
}
