/*
 * Validates an imported domestic treasury transfer by running the base, internal and typed import
 * specifications in turn and combining their results. The class has no chain of its own and does
 * not override Initialize. The internal specification takes the place of the external one that the
 * non-treasury transfers use.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    using System.Text;
    using Raldevio.Universe.Core.DbInteraction;
    using Raldevio.Universe.Core.Security.SecurityManagement;
    using Raldevio.Universe.Kernel.Data;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications;
    using Raldevio.Universe.Setup.Services.CashFlowModel;
    using Raldevio.Universe.Setup.Services.CompanyManagement;
    using Raldevio.Universe.Setup.Services.CountryManagement;
    using Raldevio.Universe.Setup.Services.CurrencyManagement;
    using Raldevio.Universe.Setup.Services.Parties;

    public class DomesticTreasuryImportValidationSpecification : Specification<IDomesticTreasuryTransfer>
    {
        protected override bool IsSatisfiedByCompound(IDomesticTreasuryTransfer obj, StringBuilder warnings)
        {
            // Each check runs whatever the earlier outcome, because &= does not short-circuit, so
            // warnings holds messages from all three.
            bool result = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new InternalImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new TypedImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            return result;
        }
    }
}
