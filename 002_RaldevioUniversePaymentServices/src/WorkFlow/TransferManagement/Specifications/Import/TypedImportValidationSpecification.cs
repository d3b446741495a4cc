/*
 * Checks that a typed payment's applicant company code and issuing branch code exist. The branch
 * lookup's CodeIsMandatory flag depends on the transaction category. The branch lookup is a shared
 * static instance inside the static chain. Each evaluation locks it, sets the flag from the
 * entity, then runs the chain, so the setting and the check that uses it are not interleaved with
 * another caller's.
 */
using System.Text;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Setup.Services.CompanyManagement;
using Raldevio.Universe.Setup.Services.Parties;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    public class TypedImportValidationSpecification : Specification<ITypedPaymentBaseEntity>
    {
        /// <summary>
        /// Held apart from the chain so its CodeIsMandatory flag can be set for each entity. The
        /// chain holds this same instance.
        /// </summary>
        private static CodeExistSpecification<ITypedPaymentBaseEntity, BranchManager, Branch, string
            , SimplePKFilter>
            branchCodeExists;

        internal static ISpecification<ITypedPaymentBaseEntity> Specification;

        protected override bool IsSatisfiedByCompound(ITypedPaymentBaseEntity obj, StringBuilder warnings)
        {
            lock (branchCodeExists)
            {
                // This must run before the chain, which reads the flag set here.
                InitBranchMandatoryValueStatus(obj);

                return Specification.IsSatisfiedBy(obj, warnings);
            }
        }

        protected override void Initialize()
        {
            Specification = new CodeExistSpecification<ITypedPaymentBaseEntity, CompanyManager, Company, string, CompanyFilter>
                ("ApplicantCode", false, Setup.Services.CompanyManagement.CompanyManager.Instance, SecurityObject.Company);

            branchCodeExists = new CodeExistSpecification<ITypedPaymentBaseEntity, BranchManager, Branch,
                string, SimplePKFilter>(
                "IssuingBranch", false, BranchManager.Instance);

            Specification = Specification.And(branchCodeExists);
        }

        /// <summary>
        /// Writes the shared instance's flag. Cash or Cashbook clears CodeIsMandatory, and any
        /// other category sets it. For example, a Cashbook entry clears it and the next non-cash
        /// entry sets it again.
        /// </summary>
        public void InitBranchMandatoryValueStatus(IPaymentBaseEntity obj)
        {
            if (obj.TransactionCategory == TransactionCategories.Cash ||
                obj.TransactionCategory == TransactionCategories.Cashbook)
            {
                branchCodeExists.CodeIsMandatory = false;
            }
            else
            {
                branchCodeExists.CodeIsMandatory = true;
            }
        }
    }
}
