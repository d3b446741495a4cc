/*
 * Defines the import checks for the two payee kinds of a payment. The external check looks up the
 * payee currency code and the debit account. It skips the currency lookup for an occasional third
 * party by toggling a shared static instance under a lock. The internal check looks up the payee
 * company, the debit account and the payee account through a fixed chain with no per-call state,
 * so it takes no lock. Both chains are static fields and are rebuilt whenever Initialize runs.
 */
using System.Text;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Core.Security.SecurityManagement;
using Raldevio.Universe.Setup.Services.Accounts;
using Raldevio.Universe.Setup.Services.CompanyManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import
{
    public class ExternalImportValidationSpecification : Specification<IPaymentExternalBaseEntity>
    {
        /// <summary>
        /// Shared by all instances and also the head of the chain, so changing Enabled changes what
        /// the whole chain checks.
        /// </summary>
        private static CodeExistSpecification<IPaymentExternalBaseEntity, CurrencyManager, Currency, string,
            CurrencyFilter>
            curCodeExists;

        protected static ISpecification<IPaymentExternalBaseEntity> Specification;

        protected override bool IsSatisfiedByCompound(IPaymentExternalBaseEntity obj, StringBuilder warnings)
        {
            // Without the lock, another caller could overwrite this caller's Enabled setting
            // before its chain evaluation finished.
            lock (curCodeExists)
            {
                curCodeExists.Enabled = !obj.THPOccasionalFlag;
                return Specification.IsSatisfiedBy(obj, warnings);
            }
        }

        protected override void Initialize()
        {
            Specification = null;

            curCodeExists = new CodeExistSpecification<IPaymentExternalBaseEntity, CurrencyManager, Currency, string,
                CurrencyFilter>(
                "THPPayeeCurrencyCode", true, CurrencyManager.Instance);

            Specification = curCodeExists;

            // The And result replaces Specification, so the stored chain holds both the currency
            // lookup and the debit account lookup. The account lookup is made under the Debit
            // security object.
            Specification = Specification.And(new CodeExistSpecification<IPaymentExternalBaseEntity, BankAccountManager
                , BankAccountEntity, string, BankAccountFilter>(
                "DebitAccount", true, BankAccountManager.Instance, SecurityObject.Debit));
        }
    }

    public class InternalImportValidationSpecification : Specification<IPOInternalBaseEntity>
    {
        protected static ISpecification<IPOInternalBaseEntity> Specification;

        protected override bool IsSatisfiedByCompound(IPOInternalBaseEntity obj, StringBuilder warnings)
        {
            return Specification.IsSatisfiedBy(obj, warnings);
        }

        protected override void Initialize()
        {
            // Starts the internal chain with the payee company code, looked up under the Company
            // security object.
            Specification = new CodeExistSpecification<IPOInternalBaseEntity, CompanyManager, Company, string, CompanyFilter>
                                    ("CmpPayeeCode", true, Setup.Services.CompanyManagement.CompanyManager.Instance, SecurityObject.Company);


            Specification = Specification.And(new CodeExistSpecification<IPOInternalBaseEntity, BankAccountManager,
                                BankAccountEntity ,string, BankAccountFilter>(
                                "DebitAccount", true, BankAccountManager.Instance, SecurityObject.Internal, SecurityObject.Debit));
            // The payee account is looked up with the ThirdParty and Debit security objects and
            // passes false. The debit account above uses Internal and Debit and passes true.
            Specification = Specification.And(new CodeExistSpecification<IPOInternalBaseEntity, BankAccountManager,
                                BankAccountEntity, string, BankAccountFilter>(
                                "CmpPayeeAccount", false, BankAccountManager.Instance, SecurityObject.ThirdParty, SecurityObject.Debit));
        }
    }
}
