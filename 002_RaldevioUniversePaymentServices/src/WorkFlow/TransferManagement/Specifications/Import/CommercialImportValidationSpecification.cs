/*
 * Validates an imported commercial transfer in two stages. It first runs the base, external and
 * typed import checks, then a commercial chain that looks up the beneficiary third party, the
 * commercial function and the interest rate codes. The beneficiary lookup is one shared static
 * instance whose Enabled flag is set for each transfer. Each evaluation locks on that instance so
 * the flag setting and the check that reads it stay together.
 */
using System.Text;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.Parties;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    public class CommercialImportValidationSpecification : Specification<ICommercialTransfer>
    {
        /// <summary>
        /// Held apart from the chain so its Enabled flag can be changed for each transfer. The
        /// chain built in Initialize holds this same instance, so the flag controls that link.
        /// </summary>
        private static CodeExistSpecification<ICommercialTransfer, ThirdPartyManager, ThirdParty, string
            , ThirdPartyFilter>
            beneficiaryCodeExists;

        protected static ISpecification<ICommercialTransfer> Specification;

        protected override bool IsSatisfiedByCompound(ICommercialTransfer obj, StringBuilder warnings)
        {
            lock (beneficiaryCodeExists)
            {
                // Disabled for an occasional beneficiary and when the beneficiary code equals the
                // payee code. For example, payee "A1" and beneficiary "A1" compare to 0, so
                // Enabled is false. This must be set before the chain below is evaluated.
                beneficiaryCodeExists.Enabled = !obj.BeneficiaryTHPOccasionalFlag &&
                                                string.Compare(obj.THPPayeeCode, obj.THPBeneficiaryCode) != 0;

                var res = new BaseImportValidationSpecification().IsSatisfiedBy(obj, warnings);
                // Using &= evaluates the right side every time, so each check runs and adds its
                // warnings even after an earlier one has failed.
                res &= new ExternalImportValidationSpecification().IsSatisfiedBy(obj, warnings);
                res &= new TypedImportValidationSpecification().IsSatisfiedBy(obj, warnings);
                res &= Specification.IsSatisfiedBy(obj, warnings);

                return res;
            }
        }

        protected override void Initialize()
        {
            beneficiaryCodeExists = new CodeExistSpecification<ICommercialTransfer, ThirdPartyManager, ThirdParty,
                string, ThirdPartyFilter>(
                "THPBeneficiaryCode", false, ThirdPartyManager.Instance, SecurityObject.ThirdPartyCommercial);

            Specification = beneficiaryCodeExists
                            .And(new CodeExistSpecification<ICommercialTransfer, CommercialFunctionManager,
                                CommercialFunction, string, CommercialFunctionFilter>(
                                "CommercialFunction", false, CommercialFunctionManager.Instance))
                .And(new CodeExistSpecification<ICommercialTransfer, InterestRateManager,
                                InterestRate, string, SimplePKFilter>(
                                "InterestRate", false, InterestRateManager.Instance));
        }
    }
}
