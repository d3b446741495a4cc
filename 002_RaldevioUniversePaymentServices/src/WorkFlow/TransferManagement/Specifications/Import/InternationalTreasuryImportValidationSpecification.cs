/*
 * Validates an imported international treasury transfer with the base, internal and typed import
 * specifications and a static chain of its own. That chain, built in Initialize, checks the
 * company beneficiary code under a company security object and then the correspondent branch code.
 * The four results are combined with &=, so each check runs and adds its warnings.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    using System;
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

    public class InternationalTreasuryImportValidationSpecification : Specification<IInternationalTreasuryTransfer>
    {
        /// <summary>
        /// This field is shared by all instances and replaced on each Initialize. It is null until
        /// then, so IsSatisfiedByCompound depends on Initialize having run.
        /// </summary>
        protected static ISpecification<IInternationalTreasuryTransfer> Specification;

        protected override bool IsSatisfiedByCompound(IInternationalTreasuryTransfer obj, StringBuilder warnings)
        {
            // Unlike the international non-treasury specification, this class sets no Enabled flag
            // and takes no lock around its checks.
            bool result = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new InternalImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= new TypedImportValidationSpecification().IsSatisfiedBy(obj, warnings);

            result &= Specification.IsSatisfiedBy(obj, warnings);

            return result;
        }

        protected override void Initialize()
        {
            // Here the beneficiary is looked up among companies rather than third parties. It uses
            // SecurityObject.CompanyLimited, the same security object as the base company check.
            Specification =
                new CodeExistSpecification<IInternationalTreasuryTransfer, CompanyManager, Company, String, CompanyFilter>
                ("CmpBeneficiaryCode", false, CompanyManager.Instance, SecurityObject.CompanyLimited);

            Specification =
                Specification.And(
                new CodeExistSpecification<IInternationalTreasuryTransfer, BranchManager, Branch, String, SimplePKFilter>
                ("CorrespondentBranchCode", false, BranchManager.Instance));
        }
    }
}
