/*
 * Validates an imported domestic transfer by running the shared base checks, the external and
 * typed import checks, and a payment purpose check on Purpose2. Each call builds fresh base,
 * external and typed specification objects. The purpose check lives in a static field that
 * Initialize builds.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    using System;
    using System.Text;
    using Raldevio.Universe.Core.DbInteraction;
    using Raldevio.Universe.Core.Security.SecurityManagement;
    using Raldevio.Universe.Kernel.Data;
    using Raldevio.Universe.Payment.Core.Services.CommonElements;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
    using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications;
    using Raldevio.Universe.Setup.Services.CashFlowModel;
    using Raldevio.Universe.Setup.Services.CompanyManagement;
    using Raldevio.Universe.Setup.Services.CountryManagement;
    using Raldevio.Universe.Setup.Services.CurrencyManagement;
    using Raldevio.Universe.Setup.Services.Parties;
    using Raldevio.Universe.Setup.Services.PaymentPurposeManagement;

    public class DomesticImportValidationSpecification : Specification<IDomesticTransfer>
    {
        protected static ISpecification<IDomesticTransfer> Specification;

        protected override bool IsSatisfiedByCompound(IDomesticTransfer obj, StringBuilder warnings)
        {
            // Using &= instead of && means every specification runs even after one fails, so
            // warnings collects messages from all of them. For example, a bad currency code and a
            // bad Purpose2 are both reported, and the result is false.
            bool result = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new ExternalImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new TypedImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= Specification.IsSatisfiedBy(obj, warnings);

            return result;
        }
    
        protected override void Initialize()
        {
            // IMPORTANT: In this case we force singleton to re-read from DB
            PaymentPurposeManager.Instance.ReLoad();

            // The Purpose2 check is built after the reload above. The field is shared by all
            // instances and stays null until this line runs.
            Specification =
                new CodeExistSpecification<IDomesticTransfer, PaymentPurposeManager, PaymentPurpose, String, SimplePKFilter>("Purpose2", false, PaymentPurposeManager.Instance);
        }

    }
}
