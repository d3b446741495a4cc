/*
 * Validates an imported international transfer with the base, external and typed import checks
 * plus a static chain that checks the beneficiary third party, correspondent branch and Purpose2
 * codes. The beneficiary check is also kept in its own field, so each call can switch it on or off
 * for the transfer in hand before the chain runs. That check object is static and shared, so the
 * switch and the evaluation happen together under a lock.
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

    public class InternationalImportValidationSpecification : Specification<IInternationalTransfer>
    {
        /// <summary>
        /// This field holds the same object that Initialize places first in Specification, so
        /// Enabled can be changed for each transfer without rebuilding the chain.
        /// </summary>
        private static CodeExistSpecification<IInternationalTransfer, ThirdPartyManager, ThirdParty, String, ThirdPartyFilter> beneficiaryCodeExists;

        protected static ISpecification<IInternationalTransfer> Specification;

        protected override bool IsSatisfiedByCompound(IInternationalTransfer obj, StringBuilder warnings)
        {
            // The lock covers both setting Enabled and running every check, so a concurrent call
            // cannot change the flag for another transfer during evaluation. Initialize must have
            // set the field first, because locking on null throws.
            lock (beneficiaryCodeExists)
            {
                // The beneficiary lookup is enabled only for a non-occasional beneficiary whose
                // code differs from the payee's. With payee and beneficiary both "P01", Compare
                // returns 0 and the check is switched off. Two null codes also compare equal.
                beneficiaryCodeExists.Enabled = !obj.BeneficiaryTHPOccasionalFlag &&
                                                string.Compare(obj.THPPayeeCode, obj.THPBeneficiaryCode) != 0;

                bool result = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);

                result &= new ExternalImportValidationSpecification().IsSatisfiedBy(obj, warnings);

                result &= new TypedImportValidationSpecification().IsSatisfiedBy(obj, warnings);

                result &= Specification.IsSatisfiedBy(obj, warnings);

                return result;
            }
        }

        protected override void Initialize()
        {
            // The chained assignment stores one object in both fields before And wraps it into the
            // larger chain.
            Specification =
                beneficiaryCodeExists = new CodeExistSpecification<IInternationalTransfer, ThirdPartyManager, ThirdParty, String, ThirdPartyFilter>
                ("THPBeneficiaryCode", false, ThirdPartyManager.Instance, SecurityObject.ThirdPartyLimited);

            Specification =
                Specification.And(
                new CodeExistSpecification<IInternationalTransfer, BranchManager, Branch, String, SimplePKFilter>
                ("CorrespondentBranchCode", false, BranchManager.Instance));

            // IMPORTANT: In this case we force singleton to re-read from DB
            PaymentPurposeManager.Instance.ReLoad();

            Specification =
                Specification.And(
                new CodeExistSpecification<IInternationalTransfer, PaymentPurposeManager, PaymentPurpose, String, SimplePKFilter>("Purpose2", false, PaymentPurposeManager.Instance));
        }
    }
}
