/*
 * Enforces that a company suffix is unique on adds and updates. The constructor registers a single
 * rule. That rule asks CompanySuffixManager.Instance.IsSuffixAlreadyExists with the entity's
 * SuffixID, CompanyCode and Suffix, and fails when the manager reports a match.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements.Validators
{
    using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
    using Raldevio.Universe.Kernel.Entities;

    public class CompanySuffixValidator : BaseValidator<CompanySuffix>
    {
        public CompanySuffixValidator()
        {
            AddValidationRule(CompanySuffixUniquenessValidation);
        }

        EntityValidationStatus CompanySuffixUniquenessValidation(EntityChangeType changetype)
        {
            // Any other change type passes without a lookup.
            if (changetype == EntityChangeType.AddNew
                 || changetype == EntityChangeType.UpdateExisting
                )
            {
                if(CompanySuffixManager.Instance.IsSuffixAlreadyExists(Entity.SuffixID, Entity.CompanyCode, Entity.Suffix))
                {
                    // The same message is attached to both CompanyCode and Suffix because the
                    // conflict is in the pair, not in either field alone.
                    this.AddError("CompanyCode", EntityValidationErrorType.Error, Raldevio.Universe.Payment.Services.SR.CompanySuffixIsNotUnique);
                    this.AddError("Suffix", EntityValidationErrorType.Error, Raldevio.Universe.Payment.Services.SR.CompanySuffixIsNotUnique);
                    return EntityValidationStatus.Failed;
                }
            }
            
            return EntityValidationStatus.Successful;
        }
    }
}
