/*
 * Builds one validation chain that checks the reference codes on an imported payment against their
 * managers: transaction code, company, currency, budget code, country and economic code.
 * Initialize assembles the chain into a static field by wrapping it in And once per check.
 * IsSatisfiedByCompound evaluates that chain and appends its messages to the caller's warnings.
 * The other import specifications create this class and run it first.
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

    public class BaseImportValidationSpecification : Specification<IPaymentBaseEntity>
    {
        /// <summary>
        /// This field is static, so every instance of this class shares one chain, and each run of
        /// Initialize replaces it. It is null until Initialize has run, and calling
        /// IsSatisfiedByCompound before then throws a NullReferenceException.
        /// </summary>
        protected static ISpecification<IPaymentBaseEntity> Specification;
    
        protected override bool IsSatisfiedByCompound(IPaymentBaseEntity obj, StringBuilder warnings)
        {
            return Specification.IsSatisfiedBy(obj, warnings);
        }

        protected override void Initialize()
        {
            // Each CodeExistSpecification takes the name of the property to look up, a flag, the
            // manager singleton that holds the codes and, for the transaction and company checks,
            // a SecurityObject. The first three checks pass true for the flag and the last three
            // pass false.
            Specification =
                new CodeExistSpecification<IPaymentBaseEntity, TransactionCodeManager, TransactionCode, String, TransactionCodeFilter>
                    ("TransactionCode", true, TransactionCodeManager.Instance, SecurityObject.OutgoingTransferTxEdition);

            Specification =
                Specification.And(
                new CodeExistSpecification<IPaymentBaseEntity, CompanyManager, Company, String, CompanyFilter>
                    ("CompanyCode", true, CompanyManager.Instance, SecurityObject.CompanyLimited));

            Specification =
                Specification.And(
                new CodeExistSpecification<IPaymentBaseEntity, CurrencyManager, Currency, String, CurrencyFilter>
                    ("CurrencyCode", true, CurrencyManager.Instance));

            Specification =
                Specification.And(
                new CodeExistSpecification<IPaymentBaseEntity, BudgetCodeManager, BudgetCode, String, BudgetCodeFilter>
                    ("BudgetCode", false, BudgetCodeManager.Instance));

            Specification =
                Specification.And(
                new CodeExistSpecification<IPaymentBaseEntity, CountryManager, Country, String, SimplePKFilter>
                    ("CountryCode", false, CountryManager.Instance));

            // ReLoad runs on the economic nature manager before its check is added, so the check
            // is built against the manager after that reload.
            EconomicNatureManager.Instance.ReLoad();

            Specification =
                Specification.And(
                new CodeExistSpecification<IPaymentBaseEntity, EconomicNatureManager, EconomicNature, String, EconomicNatureFilter>
                    ("EconomicCode", false, EconomicNatureManager.Instance));
        }
    }
}
